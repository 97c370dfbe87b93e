' Stand-in for the QLM licence library (QlmLicenseLib) and the QLM.LicenseValidator wrapper.
' There is no licence server here: every licence check is refused, and nothing can make it pass.
Namespace QlmLicenseLib
    Public Enum ELicenseBinding
        None = 0
    End Enum
    Public Interface ILicenseInfo
    End Interface
    Public Class LicenseInfo
        Implements ILicenseInfo
    End Class
    Public Class QlmLicense
        Public Property ProductID As Integer
        Public Property MajorVersion As Integer
        Public Property MinorVersion As Integer

        ''' <summary>No licence, so no feature is enabled.</summary>
        Public Function IsFeatureEnabledEx(featureSet As Integer, feature As Integer) As Boolean
            Return False
        End Function

        ''' <summary>No server here: no network call; returns "" with empty results.</summary>
        Public Function GetLatestEligibleVersion(url As String, activationKey As String, computerKey As String, productID As Integer, major As Integer, minor As Integer, ByRef version As String, ByRef type As String, ByRef xmlResults As String) As String
            version = ""
            type = ""
            xmlResults = ""
            Return ""
        End Function

        ''' <summary>There are never server results to parse: always False.</summary>
        Public Function ParseResults(xml As String, ByRef info As ILicenseInfo, ByRef message As String) As Boolean
            message = "No licence server results (the licence server is not available)."
            Return False
        End Function

        ''' <summary>True when the file exists and is well-formed XML; otherwise False with the reason.</summary>
        Public Function ValidateSettingsFile(file As String, ByRef errorMsg As String) As Boolean
            errorMsg = ""
            If String.IsNullOrEmpty(file) Then
                errorMsg = "No licence settings file was given."
                Return False
            End If
            file = FixPath(file)
            If Not IO.File.Exists(file) Then
                errorMsg = "The licence settings file was not found: " & file
                Return False
            End If
            Try
                Dim doc As New System.Xml.XmlDocument With {.XmlResolver = Nothing}
                doc.Load(file)
            Catch ex As Exception
                errorMsg = "The licence settings file is not valid XML: " & file & ": " & ex.Message
                Return False
            End Try
            Return True
        End Function

        ''' <summary>Starts exe with args if the file exists (waits for it to end when wait is True);
        ''' otherwise writes one line to Console.Out and returns.</summary>
        Public Sub LaunchProcess(exe As String, args As String, wait As Boolean, b2 As Boolean)
            Dim path = FixPath(If(exe, ""))
            If path = "" OrElse Not IO.File.Exists(path) Then
                Console.Out.WriteLine("QLM: the program " & If(exe, "") & " is not on this machine; it was not started.")
                Return
            End If
            Using p = System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(path, If(args, "")) With {.UseShellExecute = False})
                If wait AndAlso p IsNot Nothing Then p.WaitForExit()
            End Using
        End Sub

        Private Shared Function FixPath(p As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
            Return p
        End Function
    End Class
End Namespace

Namespace QLM
    ''' <summary>The licence-server wrapper. The server always refuses.</summary>
    Public Class LicenseValidator
        Private ReadOnly _settingsFile As String

        Public Sub New(settingsFile As String)
            _settingsFile = settingsFile
        End Sub
        Public Property CustomData1 As String
        Public Property CustomData2 As String
        Public Property CustomData3 As String
        Public Property ActivationKey As String = ""
        Public Property ComputerKey As String = ""
        Public Property QlmLicenseObject As New QlmLicenseLib.QlmLicense

        ''' <summary>Always False, with needsActivation True and an error message.</summary>
        Public Function ValidateLicenseAtStartup(ByRef binding As QlmLicenseLib.ELicenseBinding, ByRef needsActivation As Boolean, ByRef errorMsg As String) As Boolean
            needsActivation = True
            errorMsg = "The licence could not be validated: the licence server refused it (no licence server is available)."
            Return False
        End Function
    End Class
End Namespace
