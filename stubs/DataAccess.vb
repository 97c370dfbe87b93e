' Stand-in for ElectricUI.Au.DataAccess: a small SQLite wrapper (one persistent connection, optional
' in-memory copy of the file, saveAs through the SQLite backup API) over System.Data.SQLite.
Imports System.Data.SQLite
Imports System.IO
Imports System.Text.RegularExpressions

Namespace ElectricUI.Au.DataAccess
    Public Class insertParameterSQLite
        Public Property name As String
        Public Property value As Object
    End Class

    ''' <summary>
    ''' New(path): works on the file directly. New(path, True): loads the file into an in-memory
    ''' database; changes reach a file only through saveAs. All calls go through one connection, so
    ''' ATTACH / DETACH persist between calls. Errors from SQLite are thrown as SQLiteException.
    ''' </summary>
    Public Class SQLite
        Implements IDisposable

        Private ReadOnly _conn As SQLiteConnection
        Private ReadOnly _file As String
        Private ReadOnly _inMemory As Boolean
        Private ReadOnly _lock As New Object

        Public Sub New(path As String, Optional inMemory As Boolean = False, Optional flag2 As Boolean = False)
            ' flag2 has no known meaning (every caller passes False); it is ignored.
            _file = FixPath(path)
            _inMemory = inMemory
            If inMemory Then
                _conn = New SQLiteConnection("Data Source=:memory:")
                _conn.Open()
                ' A missing file gives an empty database (nothing is created on disk).
                If File.Exists(_file) Then
                    Using src As New SQLiteConnection(ConnString(_file, True))
                        src.Open()
                        src.BackupDatabase(_conn, "main", "main", -1, Nothing, 0)
                        src.Close()
                    End Using
                End If
            Else
                _conn = New SQLiteConnection(ConnString(_file, False))
                _conn.Open()
            End If
        End Sub

        Public ReadOnly Property Connection As SQLiteConnection
            Get
                Return _conn
            End Get
        End Property

        ''' <summary>Runs any SQL. Rows of the first result set, keys ignore case, NULL as DBNull.Value;
        ''' a statement without result columns gives an empty list.</summary>
        Public Function loadDataListSQL(query As String) As List(Of Dictionary(Of String, Object))
            Dim rows As New List(Of Dictionary(Of String, Object))
            SyncLock _lock
                Using cmd As New SQLiteCommand(FixAttach(query), _conn)
                    Using rd = cmd.ExecuteReader()
                        Dim done As Boolean = False
                        Do
                            If Not done AndAlso rd.FieldCount > 0 Then
                                done = True
                                While rd.Read()
                                    Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                                    For i = 0 To rd.FieldCount - 1
                                        Dim key = rd.GetName(i)
                                        ' Duplicate column names: the first one wins.
                                        If Not row.ContainsKey(key) Then row.Add(key, rd.GetValue(i))
                                    Next
                                    rows.Add(row)
                                End While
                            End If
                        Loop While rd.NextResult() ' runs any remaining statements
                    End Using
                End Using
            End SyncLock
            Return rows
        End Function

        ''' <summary>Runs an INSERT/UPDATE with @name parameters; returns the rows affected.</summary>
        Public Function preparedInsert(query As String, parameters As List(Of insertParameterSQLite), Optional extra As Object = Nothing) As Integer
            Return Execute(query, parameters)
        End Function

        ''' <summary>Runs any non-query (DELETE, UPDATE, vacuum…); returns the rows affected.</summary>
        Public Function executeSQL(sql As String, Optional parameters As List(Of insertParameterSQLite) = Nothing) As Integer
            Return Execute(sql, parameters)
        End Function

        ''' <summary>Writes the whole main database to path (backup API) and returns a new handle on
        ''' that file, in memory or not as inMemory says. This handle stays open.</summary>
        Public Function saveAs(path As String, Optional inMemory As Boolean = False) As SQLite
            Dim target = FixPath(path)
            ' A file-backed handle saved onto its own file: the data is already there.
            Dim sameFile = Not _inMemory AndAlso
                String.Equals(IO.Path.GetFullPath(target), IO.Path.GetFullPath(_file),
                              If(IO.Path.DirectorySeparatorChar = "\"c, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal))
            If Not sameFile Then
                SyncLock _lock
                    Using dest As New SQLiteConnection(ConnString(target, False))
                        dest.Open()
                        _conn.BackupDatabase(dest, "main", "main", -1, Nothing, 0)
                        dest.Close()
                    End Using
                End SyncLock
            End If
            Return New SQLite(target, inMemory, False)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _conn.Dispose()
        End Sub

        Private Function Execute(sql As String, parameters As List(Of insertParameterSQLite)) As Integer
            SyncLock _lock
                Using cmd As New SQLiteCommand(FixAttach(sql), _conn)
                    If parameters IsNot Nothing Then
                        For Each p In parameters
                            cmd.Parameters.AddWithValue(p.name, ParamValue(p.value))
                        Next
                    End If
                    Return cmd.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        Private Shared Function ParamValue(v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If TypeOf v Is [Enum] Then Return Convert.ChangeType(v, [Enum].GetUnderlyingType(v.GetType()))
            If TypeOf v Is Char Then Return v.ToString()
            Return v
        End Function

        Private Shared Function ConnString(file As String, readOnlyOpen As Boolean) As String
            Dim b As New SQLiteConnectionStringBuilder With {.DataSource = file, .Pooling = False}
            If readOnlyOpen Then b.ReadOnly = True : b.FailIfMissing = True
            Return b.ToString()
        End Function

        ' The game builds paths with "\" as well as "/"; on Linux/macOS "\" becomes "/".
        Private Shared Function FixPath(p As String) As String
            If p Is Nothing Then Throw New ArgumentNullException(NameOf(p))
            If IO.Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\"c, "/"c)
            Return p
        End Function

        ' Same for the file name in ATTACH [DATABASE] '...'.
        Private Shared ReadOnly AttachRx As New Regex("^(\s*ATTACH\s+(?:DATABASE\s+)?')((?:[^']|'')*)(')", RegexOptions.IgnoreCase)
        Private Shared Function FixAttach(sql As String) As String
            If sql Is Nothing OrElse IO.Path.DirectorySeparatorChar <> "/"c Then Return sql
            Return AttachRx.Replace(sql, Function(m) m.Groups(1).Value & m.Groups(2).Value.Replace("\"c, "/"c) & m.Groups(3).Value)
        End Function
    End Class
End Namespace
