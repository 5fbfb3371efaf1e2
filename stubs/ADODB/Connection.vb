' Stand-in: ADODB replacement (no COM here) - enums and Connection, working on SQLite files through Mono.Data.Sqlite.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenForwardOnly = 0
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
    End Enum

    ' Jet/ODBC connection strings open the named file as a SQLite database; DSN= goes through odbc.ini
    ' ($ODBCINI, else ~/.odbc.ini); the Excel ODBC driver's DBQ= workbook is read through Excel.Application.
    <ProgId("ADODB.Connection")>
    Public Class Connection
        Public ConnectionString As String = "", Provider As String = "", CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Friend Db As SqliteConnection, Xls As String

        Public ReadOnly Property State As Integer
            Get
                Return If(Db Is Nothing AndAlso Xls Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>
        ''' Unlike ADO, which hands the string to the provider it names, this stub ignores Provider,
        ''' UserID, Password and Options and opens the named file as a SQLite database.
        ''' </summary>
        Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            Dim kv As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each p In Me.ConnectionString.Split(";"c)
                If p.Contains("=") Then kv(p.Substring(0, p.IndexOf("=")).Trim()) = p.Substring(p.IndexOf("=") + 1).Trim()
            Next
            Dim f As String = Nothing
            If kv.ContainsKey("DSN") Then
                f = Dsn(kv("DSN"))
            ElseIf kv.ContainsKey("DBQ") AndAlso kv.ContainsKey("Driver") AndAlso kv("Driver").ToLower.Contains("excel") Then
                Xls = kv("DBQ") : Return
            ElseIf Not kv.TryGetValue("Data Source", f) Then
                kv.TryGetValue("DBQ", f)
            End If
            If f Is Nothing Then Throw Fail(-2147467259, "No data source named in the connection string.")
            Db = New SqliteConnection("Data Source=" & Real(f))
            Db.Open()
        End Sub

        ''' <summary>
        ''' ADO's Execute also takes RecordsAffected and Options arguments; this one takes only the
        ''' command text.
        ''' </summary>
        Public Function Execute(CommandText As String) As Recordset
            Execute = New Recordset With {.CursorLocation = CursorLocation}
            Execute.Open(CommandText, Me)
        End Function

        ''' <summary>
        ''' ADO's BeginTrans is a function that gives the new nesting level; this stub returns
        ''' nothing.
        ''' </summary>
        Public Sub BeginTrans()
            Run("BEGIN")
        End Sub

        Public Sub CommitTrans()
            Run("COMMIT")
        End Sub

        Public Sub RollbackTrans()
            Run("ROLLBACK")
        End Sub

        Public Sub Close()
            If Db IsNot Nothing Then Db.Dispose()
            Db = Nothing : Xls = Nothing
        End Sub

        Friend Function Run(sql As String, ParamArray v() As Object) As Object
            If Db Is Nothing Then Throw Fail(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
            Using c As New SqliteCommand(sql, Db)
                For i = 0 To v.Length - 1
                    c.Parameters.Add(New SqliteParameter("@p" & i, v(i)))
                Next
                Return c.ExecuteScalar()
            End Using
        End Function

        Private Shared Function Dsn(name As String) As String
            Dim ini = Environment.GetEnvironmentVariable("ODBCINI"), sec = ""
            If String.IsNullOrEmpty(ini) Then ini = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".odbc.ini")
            If File.Exists(ini) Then
                For Each l In File.ReadAllLines(ini)
                    Dim m = Regex.Match(l, "^\s*(?:\[(.*)\]|Database\s*=\s*(.*?))\s*$", RegexOptions.IgnoreCase)
                    If m.Groups(1).Success Then sec = m.Groups(1).Value
                    If m.Groups(2).Success AndAlso String.Compare(sec, name, True) = 0 Then Return Path.Combine(Path.GetDirectoryName(Path.GetFullPath(ini)), m.Groups(2).Value)
                Next
            End If
            Throw Fail(-2147467259, "[Microsoft][ODBC Driver Manager] Data source name not found and no default driver specified")
        End Function

        ' The file as named, else the one whose name differs only in case (the code spells Author.mdb both ways).
        Private Shared Function Real(p As String) As String
            ' Names as the directory lists them: SQLite opens files itself, past Mono's path mapping.
            Dim r As String = Nothing
            For Each q In {p.Replace("\"c, "/"c), p}
                Dim d = Path.GetDirectoryName(q), n = Path.GetFileName(q)
                If d = "" Then d = "."
                If Directory.Exists(d) Then
                    For Each f In Directory.GetFiles(d)
                        If Path.GetFileName(f) = n Then Return f
                        If r Is Nothing AndAlso String.Compare(Path.GetFileName(f), n, True) = 0 Then r = f
                    Next
                End If
            Next
            If r Is Nothing Then Throw Fail(-2147467259, "Could not find file '" & p & "'.")
            Return r
        End Function

        Friend Shared Function Fail(n As Integer, msg As String) As Exception
            Return New COMException(msg, If(n < 0, n, &H800A0000 Or n))
        End Function
    End Class

    Public Class ConnectionClass
        Inherits Connection
    End Class

End Namespace
