' Stand-in for the ElectricUI web-UI host: no browser and no HTML. Page handler classes are found by
' name in the game assembly, their lifecycle is run as the real host did, and every page write is
' printed to Console.Out as one plain line.
'
' Start:  Dim ui As New WebUI(pagesAssembly) : g_webUI = ui : ui.Run(Console.In, "html/mainmenu.html")
' Run opens the page, then reads one command a line until "quit" or the end of input. Execute(line) runs one command.
'
' Commands (in place of clicks and the page's JavaScript):
'   call [target.]function [json]  call a handler function. target: the current page (default), one of its
'                                  includes, or the open modal. json: an object -> passed as jsonObj
'                                  (f(webui, jsonObj)); an array (or one scalar) -> positional arguments,
'                                  converted to the parameter types (a leading WebUI parameter gets the host);
'                                  absent -> no arguments, or jsonObj = {} when f takes (webui, jsonObj).
'   go page.html                   follow a link (same as GoToPage). Folders are ignored: html/x.html = x.html.
'   reload                         reload the current page.
'   modal name [json]              open a modal (OnShow with the parsed json as params, or Nothing).
'   modal name?key=value&...       open a modal from a link (e.g. modal playercard?playerID=12): OnShowFromLink
'                                  gets the link's parameters (string values), then OnShow runs as above.
'   close                          close the open modal (OnClose).
'   file /path                     the answer to the next OS.promptForFile ("" when not set).
'   reply text [target.]function   page JavaScript that calls back: after each executeJavaScript whose
'                                  script contains text, the next messagePumpAll calls the function
'                                  (as "call" does, no arguments). "reply" alone drops every rule.
'   quit                           stop Run. Empty lines and lines starting with # are ignored.
'   <button text>                  while a command or page waits on a dialog (a message box; page handlers
'                                  hand out the program's hidden window as its owner): press that button.
'                                  Run reads only these lines then, as the dialog blocks the page.
'
' Output lines (text after the colon is printed as is; newlines in it are printed as \n):
'   > <command>                    echo of each command
'   goto: <url>                    GoToPage was called (during a call it takes effect after the call returns)
'   page: <name>                   a page is entered (before its OnLoadStart); name = lower-case file stem
'   cancelled: <url>               QueryUnload cancelled the navigation
'   background: <url>              GetBackgroundURL of the entered page
'   html #id: <content>            html(selector, content) and html(selector) = content
'   html+ #id: <content>           html(selector, content, append:=True)
'   js: <script>                   executeJavaScript
'   center: <html>  /  right: <html>   setCenterWindowRegion / setRightWindowRegion
'   visible #id: true|false        setVisible
'   nav: enabled                   enableNAV
'   history: cleared               clearHistory
'   sound: <file> true|false       Audio.play(file, loop)
'   sound: stop all / stop looping Audio.stopAll / Audio.stopLooping
'   prompt: <title> -> <path>      OS.promptForFile and its answer
'   modal: <name> [<params json>]  a modal is opened
'   close: <name>                  the modal is closed (by "close", by another modal, or by leaving the page)
'   return: <json>                 the value a call returned (null for Nothing or a Sub)
'   error: <type>: <message>       an exception from a handler, include, modal or command
'   error inner: <type>: <message> its innermost exception, when there is one
'   error at: <where> | <first stack frame with a source line, else the first>
'   exit: Application.Exit         Run ended because the program called Application.Exit
'   reply: <function>              a reply rule's call runs (then its return: or error: lines)
'   dialog: <title>                a dialog waits for a button (typed lines are echoed as "> OK")
'
' Application.Exit: when WinForms can start (a display, e.g. xvfb-run -a), Run reads the commands inside a
' WinForms message loop, one command per timer tick, so Application.Exit ends Run after the current command,
' as it closed the real window. Without a display WinForms cannot start (Application.Exit then throws
' TypeInitializationException, which is printed as an error) and Run reads the commands in a plain loop.
' Environment.Exit ends the process by itself. Known gap: Application.DoEvents (or messagePumpAll) run after
' Application.Exit within the same command swallows the quit message, and Run then goes on.
'
' Lifecycle. Leaving a page: QueryUnload (cancel stops the navigation), CloseDown on the page and its
' includes, OnHostPageCloseDown on its modals; an open modal is closed without OnClose. Entering: OnLoadStart
' page, OnLoadStart includes, JavaScriptContextCreated page and includes, GetBackgroundURL, OnLoadEnd page,
' OnLoadEnd includes, OnHostPageLoad on its modals. "Its modals" = the modals opened on that page so far.
' Includes of a page come from the Includes table (DefaultIncludes for pages not listed). One handler instance
' per class, kept for the life of the WebUI. A page, include or modal with no class is HTML only. GoToPage
' during a command or a lifecycle step takes effect when it ends (the last request wins). runOnUIThread runs
' the action inline and prints its exceptions. Host-level problems print "error: <text>" without a type.
Option Strict Off
Imports System.Collections.Specialized
Imports System.Reflection

Namespace ElectricUI
    Public Interface IPageHandler
    End Interface
    Public Interface ICustomPageBackground
        Function GetBackgroundURL() As String
    End Interface
    Public Class BasePageHandler
        Implements IPageHandler, ICustomPageBackground, System.Windows.Forms.IWin32Window
        Public Overridable Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        End Sub
        Public Overridable Sub JavaScriptContextCreated(webui As WebUI)
        End Sub
        Public Overridable Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        End Sub
        Public Overridable Sub CloseDown(webui As WebUI)
        End Sub
        Public Overridable Sub QueryUnload(webui As WebUI, ByRef cancel As Boolean)
        End Sub
        Public Overridable Function GetBackgroundURL() As String Implements ICustomPageBackground.GetBackgroundURL
            Return ""
        End Function
        ''' <summary>The host's window, as a page stands for the program's window (the owner of its dialogs).</summary>
        Public ReadOnly Property Handle As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return WebUI.Window.Handle
            End Get
        End Property
    End Class
    Public Interface IPageIncludeHandler
        Sub OnLoadStart(webui As WebUI, queryStringParams As NameValueCollection)
        Sub JavaScriptContextCreated(webui As WebUI)
        Sub OnLoadEnd(webui As WebUI, queryStringParams As NameValueCollection)
        Sub CloseDown(webui As WebUI)
    End Interface
    Public Interface IPageModal
        Sub OnShowFromLink(webui As WebUI, activePageHandler As IPageHandler, queryStringParams As Dictionary(Of String, Object))
        Sub OnHostPageLoad(webui As WebUI, activePageHandler As IPageHandler)
        Sub OnHostPageCloseDown(webui As WebUI)
        Sub OnShow(webui As WebUI, activePageHandler As IPageHandler, params As Object)
        Sub OnClose(webui As WebUI, activePageHandler As IPageHandler)
    End Interface
    Public Module HelperLib
        ''' <summary>The value of key in a jsonObj (any IDictionary(Of String, Object)); defaultValue when
        ''' jsonObj is Nothing or not a dictionary, or the key is missing or null.</summary>
        Public Function getValueFromJSDataObject(jsonObj As Object, key As String, Optional defaultValue As Object = Nothing) As Object
            Dim d As IDictionary(Of String, Object) = TryCast(jsonObj, IDictionary(Of String, Object))
            Dim v As Object = Nothing
            If d IsNot Nothing AndAlso key IsNot Nothing AndAlso d.TryGetValue(key, v) AndAlso v IsNot Nothing Then Return v
            Return defaultValue
        End Function
    End Module
    Public Class HtmlSlot
        Friend owner As WebUI
        Default Public WriteOnly Property Item(selector As String) As Object
            Set(value As Object)
                owner.html(selector, value, False)
            End Set
        End Property
    End Class
    Public Class AudioPlayer
        Friend owner As WebUI
        Public Sub play(file As String, [loop] As Boolean)
            owner.Out("sound: " & file & " " & If([loop], "true", "false"))
        End Sub
        Public Sub stopAll()
            owner.Out("sound: stop all")
        End Sub
        Public Sub stopLooping()
            owner.Out("sound: stop looping")
        End Sub
    End Class
    Public Class OSHelper
        Friend owner As WebUI
        Friend nextFile As String = ""
        Public Function promptForFile(title As String, filterName As String, pattern As String, initialDir As String) As String
            Dim answer As String = nextFile
            nextFile = ""
            owner.Out("prompt: " & title & " -> " & answer)
            Return answer
        End Function
    End Class

    Public Class WebUI
        Public Delegate Sub invokeUIThread()

        ''' <summary>Includes per page name (ignoring case). Pages not listed get DefaultIncludes.</summary>
        Public ReadOnly Includes As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        Public DefaultIncludes As String() = {"sidemenu", "hamburger_helper", "inc_common", "inc_saveas", "ticker"}

        Private ReadOnly handlerTypes As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly instances As New Dictionary(Of Type, Object)
        Private ReadOnly outLock As New Object
        Private ReadOnly _html As New HtmlSlot
        Private ReadOnly _audio As New AudioPlayer
        Private ReadOnly _os As New OSHelper

        Private busy As Integer              ' > 0 while a command or a page lifecycle runs
        Private pendingUrl As String         ' GoToPage asked for during a call (last wins)
        Private curUrl As String, curName As String
        Private curPage As BasePageHandler
        Private curIncludes As New List(Of KeyValuePair(Of String, IPageIncludeHandler))
        Private modalName As String, modalObj As IPageModal
        Private ReadOnly pageModals As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        Private input As IO.TextReader
        Private stopped As Boolean
        Private WithEvents tmr As System.Windows.Forms.Timer
        Private dialogShown As System.Windows.Forms.Form
        Private Shared _window As System.Windows.Forms.Form

        ''' <summary>The program's window: hidden, as no page is drawn (created on first use).</summary>
        Friend Shared ReadOnly Property Window As System.Windows.Forms.Form
            Get
                If _window Is Nothing Then _window = New System.Windows.Forms.Form
                Return _window
            End Get
        End Property

        Public Sub New()
            Me.New(Nothing)
        End Sub

        ''' <summary>pages: the assembly holding the page, modal and include handler classes.</summary>
        Public Sub New(pages As Assembly)
            _html.owner = Me : _audio.owner = Me : _os.owner = Me
            For Each p In {"mainmenu", "create", "create2", "create3", "loadleague", "exhibition",
                           "tournamentmakersetup", "tournamentmaker", "editdatabase", "credits"}
                Includes(p) = New String() {}
            Next
            For Each p In {"dashboard", "staff", "teamroster", "teamstats", "incomingrecruits", "depth", "strategy",
                           "insights", "teamschedule", "teaminfo", "teamhistory"}
                Includes(p) = DefaultIncludes.Concat({"teamtopmenu"}).ToArray()
            Next
            If pages Is Nothing Then Return
            Dim types As Type()
            Try
                types = pages.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types
            End Try
            For Each t In types
                If t Is Nothing OrElse Not t.IsClass OrElse t.IsNested OrElse t.IsAbstract Then Continue For
                If Not (GetType(IPageHandler).IsAssignableFrom(t) OrElse GetType(IPageModal).IsAssignableFrom(t) OrElse
                        GetType(IPageIncludeHandler).IsAssignableFrom(t)) Then Continue For
                If Not handlerTypes.ContainsKey(t.Name) OrElse t.Namespace = "EVVITO" Then handlerTypes(t.Name) = t
            Next
        End Sub

        ' ---- page writes ----
        Friend Sub Out(line As String)
            line = line.Replace(vbCrLf, "\n").Replace(vbLf, "\n").Replace(vbCr, "\n")
            SyncLock outLock
                Console.Out.WriteLine(line)
                Console.Out.Flush()
            End SyncLock
        End Sub

        Public Sub html(selector As String, content As Object, Optional append As Boolean = False)
            Out(If(append, "html+ ", "html ") & selector & ": " & If(content Is Nothing, "", content.ToString()))
        End Sub
        Public Function html() As HtmlSlot
            _html.owner = Me
            Return _html
        End Function
        Public Sub executeJavaScript(script As String)
            Out("js: " & script)
            SyncLock replyQueue
                For Each r In replies
                    If script.Contains(r.Key) Then replyQueue.Enqueue(r.Value)
                Next
            End SyncLock
        End Sub
        Private ReadOnly replies As New Dictionary(Of String, String)
        Private ReadOnly replyQueue As New Queue(Of String)
        Public Sub setCenterWindowRegion(html As String)
            Out("center: " & html)
        End Sub
        Public Sub setRightWindowRegion(html As String)
            Out("right: " & html)
        End Sub
        Public Sub clearHistory()
            Out("history: cleared")
        End Sub
        Public Sub enableNAV()
            Out("nav: enabled")
        End Sub
        Public Sub setVisible(selector As String, visible As Boolean)
            Out("visible " & selector & ": " & If(visible, "true", "false"))
        End Sub
        Public ReadOnly Property Audio As AudioPlayer
            Get
                _audio.owner = Me
                Return _audio
            End Get
        End Property
        Public ReadOnly Property OS As OSHelper
            Get
                _os.owner = Me
                Return _os
            End Get
        End Property

        ''' <summary>Runs the action inline; its exceptions are printed, not passed to the caller.</summary>
        Public Sub runOnUIThread(action As invokeUIThread)
            Guard("runOnUIThread", Sub() action.Invoke())
        End Sub
        Private Shared noDisplay As Boolean
        Public Sub messagePumpAll(ms As Integer)
            Dim spec As String = Nothing
            SyncLock replyQueue
                If replyQueue.Count > 0 Then spec = replyQueue.Dequeue()
            End SyncLock
            If spec IsNot Nothing Then
                Out("reply: " & spec)
                DoCall(spec)
            End If
            If noDisplay Then Return
            Try
                System.Windows.Forms.Application.DoEvents()
            Catch ex As TypeInitializationException   ' no display: nothing to pump
                noDisplay = True
            End Try
        End Sub

        ' ---- navigation ----
        Public Sub GoToPage(url As String, Optional flag As Boolean = False)
            Out("goto: " & url)
            pendingUrl = url
            If busy = 0 Then FlushNav()
        End Sub

        Private Sub FlushNav()
            While pendingUrl IsNot Nothing
                Dim url As String = pendingUrl
                pendingUrl = Nothing
                busy += 1
                Try
                    Navigate(url)
                Finally
                    busy -= 1
                End Try
            End While
        End Sub

        Private Shared Function PageName(url As String) As String
            Dim s As String = url
            Dim q As Integer = s.IndexOfAny({"?"c, "&"c})
            If q >= 0 Then s = s.Substring(0, q)
            s = s.Substring(s.LastIndexOfAny({"/"c, "\"c}) + 1)
            If s.EndsWith(".html", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(0, s.Length - 5)
            Return s
        End Function

        Private Shared Function QueryOf(url As String) As NameValueCollection
            Dim qs As New NameValueCollection
            Dim q As Integer = url.IndexOfAny({"?"c, "&"c})
            If q < 0 Then Return qs
            For Each part In url.Substring(q + 1).Split("&"c)
                If part = "" Then Continue For
                Dim eq As Integer = part.IndexOf("="c)
                If eq < 0 Then qs.Add(Uri.UnescapeDataString(part), "") Else qs.Add(Uri.UnescapeDataString(part.Substring(0, eq)), Uri.UnescapeDataString(part.Substring(eq + 1)))
            Next
            Return qs
        End Function

        Private Function ModalsOf(page As String) As List(Of String)
            If Not pageModals.ContainsKey(page) Then pageModals(page) = New List(Of String)
            Return pageModals(page)
        End Function

        Private Sub Navigate(url As String)
            Dim page As BasePageHandler = curPage
            If curName IsNot Nothing Then
                ' leaving
                Dim cancel As Boolean = False
                If page IsNot Nothing Then Guard(curName & ".QueryUnload", Sub() page.QueryUnload(Me, cancel))
                If cancel Then
                    Out("cancelled: " & url)
                    Return
                End If
                If page IsNot Nothing Then Guard(curName & ".CloseDown", Sub() page.CloseDown(Me))
                For Each inc In curIncludes
                    Guard(inc.Key & ".CloseDown", Sub() inc.Value.CloseDown(Me))
                Next
                For Each m In ModalsOf(curName)
                    Dim mo As IPageModal = TryCast(GetHandler(m, GetType(IPageModal)), IPageModal)
                    If mo IsNot Nothing Then Guard(m & ".OnHostPageCloseDown", Sub() mo.OnHostPageCloseDown(Me))
                Next
                If modalName IsNot Nothing Then Out("close: " & modalName)
                modalName = Nothing : modalObj = Nothing
            End If

            ' entering
            curUrl = url
            curName = PageName(url).ToLowerInvariant()
            Out("page: " & curName)
            curPage = TryCast(GetHandler(curName, GetType(BasePageHandler)), BasePageHandler)
            page = curPage
            curIncludes = New List(Of KeyValuePair(Of String, IPageIncludeHandler))
            Dim incNames As String() = DefaultIncludes
            If Includes.ContainsKey(curName) Then incNames = Includes(curName)
            For Each n In incNames
                Dim h As IPageIncludeHandler = TryCast(GetHandler(n, GetType(IPageIncludeHandler)), IPageIncludeHandler)
                If h IsNot Nothing Then curIncludes.Add(New KeyValuePair(Of String, IPageIncludeHandler)(n, h))
            Next
            Dim qs As NameValueCollection = QueryOf(url)
            Dim name As String = curName
            If page IsNot Nothing Then Guard(name & ".OnLoadStart", Sub() page.OnLoadStart(Me, qs))
            For Each inc In curIncludes
                Guard(inc.Key & ".OnLoadStart", Sub() inc.Value.OnLoadStart(Me, qs))
            Next
            If page IsNot Nothing Then Guard(name & ".JavaScriptContextCreated", Sub() page.JavaScriptContextCreated(Me))
            For Each inc In curIncludes
                Guard(inc.Key & ".JavaScriptContextCreated", Sub() inc.Value.JavaScriptContextCreated(Me))
            Next
            Dim bg As ICustomPageBackground = TryCast(page, ICustomPageBackground)
            If bg IsNot Nothing Then Guard(name & ".GetBackgroundURL", Sub() Out("background: " & bg.GetBackgroundURL()))
            If page IsNot Nothing Then Guard(name & ".OnLoadEnd", Sub() page.OnLoadEnd(Me, qs))
            For Each inc In curIncludes
                Guard(inc.Key & ".OnLoadEnd", Sub() inc.Value.OnLoadEnd(Me, qs))
            Next
            For Each m In ModalsOf(name).ToArray()
                Dim mo As IPageModal = TryCast(GetHandler(m, GetType(IPageModal)), IPageModal)
                If mo IsNot Nothing Then Guard(m & ".OnHostPageLoad", Sub() mo.OnHostPageLoad(Me, page))
            Next
        End Sub

        ''' <summary>The one instance of the handler class called name, if it is a kind; else Nothing.</summary>
        Private Function GetHandler(name As String, kind As Type) As Object
            Dim t As Type = Nothing
            If Not handlerTypes.TryGetValue(name, t) OrElse Not kind.IsAssignableFrom(t) Then Return Nothing
            If Not instances.ContainsKey(t) Then
                Dim o As Object = Nothing
                Guard("New " & t.Name, Sub() o = Activator.CreateInstance(t))
                If o Is Nothing Then Return Nothing
                instances(t) = o
            End If
            Return instances(t)
        End Function

        ' ---- modals ----
        Public Sub showPageModal(name As String, Optional params As Object = Nothing, Optional flag As Boolean = False)
            If modalName IsNot Nothing Then CloseModal()
            Out("modal: " & name & If(params Is Nothing, "", " " & ToJson(params, 0)))
            Dim link As Dictionary(Of String, Object) = Nothing
            If name.Contains("?") Then
                link = New Dictionary(Of String, Object)
                Dim qs As NameValueCollection = QueryOf(name)
                For Each k As String In qs.AllKeys
                    link(k) = qs(k)
                Next
                name = PageName(name)
            End If
            modalName = name
            modalObj = TryCast(GetHandler(name, GetType(IPageModal)), IPageModal)
            If curName IsNot Nothing AndAlso Not ModalsOf(curName).Contains(name, StringComparer.OrdinalIgnoreCase) Then ModalsOf(curName).Add(name)
            Dim mo As IPageModal = modalObj
            If mo IsNot Nothing AndAlso link IsNot Nothing Then Guard(name & ".OnShowFromLink", Sub() mo.OnShowFromLink(Me, curPage, link))
            If mo IsNot Nothing Then Guard(name & ".OnShow", Sub() mo.OnShow(Me, curPage, params))
        End Sub

        Private Sub CloseModal()
            If modalName Is Nothing Then
                Out("error: no modal is open")
                Return
            End If
            Dim name As String = modalName, mo As IPageModal = modalObj
            Out("close: " & name)
            modalName = Nothing : modalObj = Nothing
            If mo IsNot Nothing Then Guard(name & ".OnClose", Sub() mo.OnClose(Me, curPage))
        End Sub

        ' ---- commands ----
        ''' <summary>Opens page (if given), then reads commands from input until "quit" or its end (see the top of this file).</summary>
        Public Sub Run(input As IO.TextReader, Optional page As String = Nothing)
            Me.input = input
            stopped = False
            messagePumpAll(0)
            If Not noDisplay Then
                tmr = New System.Windows.Forms.Timer With {.Interval = 1}
                tmr.Start()
                If page IsNot Nothing Then GoToPage(page)
                System.Windows.Forms.Application.Run(New System.Windows.Forms.ApplicationContext())
                tmr.Stop()
                tmr.Dispose()
                tmr = Nothing
                If Not stopped Then Out("exit: Application.Exit")
            Else
                If page IsNot Nothing Then GoToPage(page)
                While Not stopped
                    ReadOne()
                End While
            End If
        End Sub

        Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
            If busy = 0 Then
                ReadOne()
                If stopped Then System.Windows.Forms.Application.ExitThread()
                Return
            End If
            ' A command or page is running: while it waits on a dialog, each line presses one of its buttons.
            Dim dialog = System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form)().LastOrDefault(Function(f) f.Modal)
            If dialog Is Nothing OrElse stopped Then Return
            If dialog IsNot dialogShown Then Out("dialog: " & dialog.Text)
            dialogShown = dialog
            Dim line As String = input.ReadLine()
            If line Is Nothing Then
                stopped = True
                Return
            End If
            line = line.Trim()
            Out("> " & line)
            Dim button = dialog.Controls.OfType(Of System.Windows.Forms.Button)().FirstOrDefault(Function(b) b.Text.Equals(line, StringComparison.OrdinalIgnoreCase))
            If button Is Nothing Then Out("error: " & dialog.Text & " has no button " & line) Else button.PerformClick()
        End Sub

        Private Sub ReadOne()
            Dim line As String = input.ReadLine()
            If line Is Nothing Then
                stopped = True
            ElseIf line.Trim().Equals("quit", StringComparison.OrdinalIgnoreCase) Then
                Out("> quit")
                stopped = True
            Else
                Execute(line)
            End If
        End Sub

        ''' <summary>Runs one command line (see the top of this file). "quit" does nothing here.</summary>
        Public Sub Execute(line As String)
            line = line.Trim()
            If line = "" OrElse line.StartsWith("#") Then Return
            Out("> " & line)
            Dim sp As Integer = line.IndexOf(" "c)
            Dim cmd As String = If(sp < 0, line, line.Substring(0, sp)).ToLowerInvariant()
            Dim rest As String = If(sp < 0, "", line.Substring(sp + 1).Trim())
            busy += 1
            Try
                Select Case cmd
                    Case "call" : DoCall(rest)
                    Case "go" : GoToPage(rest)
                    Case "reload"
                        If curUrl Is Nothing Then Out("error: no page to reload") Else GoToPage(curUrl)
                    Case "modal"
                        Dim msp As Integer = rest.IndexOf(" "c)
                        If msp < 0 Then showPageModal(rest) Else showPageModal(rest.Substring(0, msp), ParseJson(rest.Substring(msp + 1)))
                    Case "close" : CloseModal()
                    Case "file" : _os.nextFile = rest
                    Case "reply"
                        Dim rsp As Integer = rest.LastIndexOf(" "c)
                        SyncLock replyQueue
                            If rsp < 0 Then replies.Clear() : replyQueue.Clear() Else replies(rest.Substring(0, rsp)) = rest.Substring(rsp + 1)
                        End SyncLock
                    Case "quit"
                    Case Else : Out("error: unknown command: " & cmd)
                End Select
            Catch ex As Exception
                PrintError(ex, cmd)
            Finally
                busy -= 1
            End Try
            If busy = 0 Then FlushNav()
        End Sub

        Private Sub DoCall(rest As String)
            Dim sp As Integer = rest.IndexOfAny({" "c, vbTab(0)})
            Dim spec As String = If(sp < 0, rest, rest.Substring(0, sp))
            Dim jsonText As String = If(sp < 0, "", rest.Substring(sp + 1).Trim())
            Dim target As Object = curPage, targetName As String = curName, fname As String = spec
            Dim dot As Integer = spec.IndexOf("."c)
            If dot >= 0 Then
                targetName = spec.Substring(0, dot) : fname = spec.Substring(dot + 1)
                target = Nothing
                If String.Equals(targetName, curName, StringComparison.OrdinalIgnoreCase) Then target = curPage
                If String.Equals(targetName, modalName, StringComparison.OrdinalIgnoreCase) Then target = modalObj
                For Each inc In curIncludes
                    If String.Equals(inc.Key, targetName, StringComparison.OrdinalIgnoreCase) Then target = inc.Value
                Next
            End If
            If target Is Nothing Then
                Out("error: no handler for " & If(targetName, "(no page)") & " here")
                Return
            End If

            ' arguments: absent, a jsonObj, or positional values
            Dim absent As Boolean = (jsonText = "")
            Dim parsed As Object = If(absent, Nothing, ParseJson(jsonText))
            Dim positional As List(Of Object) = Nothing
            If Not absent AndAlso Not TypeOf parsed Is IDictionary(Of String, Object) Then
                positional = TryCast(parsed, List(Of Object))
                If positional Is Nothing Then positional = New List(Of Object) From {parsed}
            End If

            For Each m In target.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                If Not m.Name.Equals(fname, StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim ps As ParameterInfo() = m.GetParameters()
                Dim args As Object() = Nothing
                Dim takesUI As Boolean = ps.Length > 0 AndAlso ps(0).ParameterType Is GetType(WebUI)
                If positional Is Nothing Then
                    If ps.Length = 0 AndAlso absent Then
                        args = New Object() {}
                    ElseIf ps.Length = 1 AndAlso takesUI AndAlso absent Then
                        args = New Object() {Me}
                    ElseIf ps.Length = 2 AndAlso takesUI Then
                        args = New Object() {Me, If(absent, New Dictionary(Of String, Object), parsed)}
                    ElseIf ps.Length = 1 AndAlso Not absent Then
                        args = New Object() {parsed}
                    End If
                Else
                    Dim vals As New List(Of Object)(positional)
                    If takesUI Then vals.Insert(0, Me)
                    If vals.Count <= ps.Length Then
                        args = New Object(ps.Length - 1) {}
                        For i As Integer = 0 To ps.Length - 1
                            If i < vals.Count Then
                                args(i) = ConvertArg(vals(i), ps(i).ParameterType)
                            ElseIf ps(i).IsOptional Then
                                args(i) = ps(i).DefaultValue
                            Else
                                args = Nothing
                                Exit For
                            End If
                        Next
                    End If
                End If
                If args Is Nothing Then Continue For
                Dim result As Object = Nothing
                Dim ok As Boolean = Guard(targetName & "." & m.Name, Sub() result = m.Invoke(target, args))
                If ok Then Out("return: " & ToJson(result, 0))
                Return
            Next
            Out("error: " & targetName & " has no public function " & fname & " that takes these arguments")
        End Sub

        Private Shared Function ConvertArg(v As Object, t As Type) As Object
            If t.IsByRef Then t = t.GetElementType()
            If v Is Nothing Then Return If(t.IsValueType, Activator.CreateInstance(t), Nothing)
            If t Is GetType(Object) OrElse t.IsInstanceOfType(v) Then Return v
            Return Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(v, t)
        End Function

        ''' <summary>Runs action; prints any exception it throws. True when it did not throw.</summary>
        Private Function Guard(where As String, action As Action) As Boolean
            Try
                action()
                Return True
            Catch ex As Exception
                PrintError(ex, where)
                Return False
            End Try
        End Function

        Private Sub PrintError(ex As Exception, where As String)
            While TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing
                ex = ex.InnerException
            End While
            Out("error: " & ex.GetType().FullName & ": " & ex.Message)
            Dim inner As Exception = ex
            While inner.InnerException IsNot Nothing
                inner = inner.InnerException
            End While
            If inner IsNot ex Then Out("error inner: " & inner.GetType().FullName & ": " & inner.Message)
            ' The first frame with a source line (the game's code under mono --debug), else the first one.
            Dim frames = If(ex.StackTrace, "").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim frame = If(frames.FirstOrDefault(Function(f) f.Contains(".vb:")), frames.FirstOrDefault())
            Out("error at: " & where & " | " & Trim(frame))
        End Sub

        ' ---- JSON ----
        ''' <summary>JSON text to plain values: Dictionary(Of String, Object), List(Of Object), String,
        ''' Boolean, Integer, Long, Double, Nothing.</summary>
        Public Shared Function ParseJson(text As String) As Object
            Return Plain(New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(text))
        End Function

        Private Shared Function Plain(v As Object) As Object
            If TypeOf v Is Decimal Then Return CDbl(v)
            If TypeOf v Is IDictionary(Of String, Object) Then
                Dim d As New Dictionary(Of String, Object)
                For Each kv In DirectCast(v, IDictionary(Of String, Object))
                    d(kv.Key) = Plain(kv.Value)
                Next
                Return d
            End If
            If TypeOf v Is Object() Then
                Dim l As New List(Of Object)
                For Each x In DirectCast(v, Object())
                    l.Add(Plain(x))
                Next
                Return l
            End If
            Return v
        End Function

        ''' <summary>A value as JSON: dictionaries, lists, scalars, and other objects by their public
        ''' fields and properties. DBNull is null.</summary>
        Public Shared Function ToJson(v As Object, depth As Integer) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return "null"
            If TypeOf v Is String OrElse TypeOf v Is Char Then Return Quote(v.ToString())
            If TypeOf v Is Boolean Then Return If(CBool(v), "true", "false")
            If TypeOf v Is Date Then Return Quote(CDate(v).ToString("o"))
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v).ToString()
            If TypeOf v Is Double OrElse TypeOf v Is Single Then
                Dim d As Double = Convert.ToDouble(v)
                If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then Return "null"
                Return d.ToString("R", Globalization.CultureInfo.InvariantCulture)
            End If
            If v.GetType().IsPrimitive OrElse TypeOf v Is Decimal Then Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
            If depth > 8 Then Return Quote(v.ToString())
            Dim parts As New List(Of String)
            If TypeOf v Is System.Collections.IDictionary Then
                For Each k In DirectCast(v, System.Collections.IDictionary).Keys
                    parts.Add(Quote(Convert.ToString(k)) & ":" & ToJson(DirectCast(v, System.Collections.IDictionary)(k), depth + 1))
                Next
                Return "{" & String.Join(",", parts) & "}"
            End If
            If TypeOf v Is System.Collections.IEnumerable Then
                For Each x In DirectCast(v, System.Collections.IEnumerable)
                    parts.Add(ToJson(x, depth + 1))
                Next
                Return "[" & String.Join(",", parts) & "]"
            End If
            For Each f In v.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
                parts.Add(Quote(f.Name) & ":" & ToJson(f.GetValue(v), depth + 1))
            Next
            For Each p In v.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If p.CanRead AndAlso p.GetIndexParameters().Length = 0 Then parts.Add(Quote(p.Name) & ":" & ToJson(p.GetValue(v, Nothing), depth + 1))
            Next
            Return "{" & String.Join(",", parts) & "}"
        End Function

        Private Shared Function Quote(s As String) As String
            Dim sb As New Text.StringBuilder("""")
            For Each c As Char In s
                Select Case c
                    Case """"c : sb.Append("\""")
                    Case "\"c : sb.Append("\\")
                    Case vbLf(0) : sb.Append("\n")
                    Case vbCr(0) : sb.Append("\r")
                    Case vbTab(0) : sb.Append("\t")
                    Case Else
                        If AscW(c) < 32 Then sb.Append("\u" & AscW(c).ToString("x4")) Else sb.Append(c)
                End Select
            Next
            Return sb.Append("""").ToString()
        End Function
    End Class
    Public Class EuiApp
    End Class
    Public Class EUIAppForm
    End Class
End Namespace
