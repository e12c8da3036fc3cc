Option Strict Off

''' <summary>
''' A test database of its own on the SQL Server stand-in, made from the shipped script.sql, with
''' parameterised statements (@p0, @p1, …) on it. The stand-in is started by its own
''' stubs/SqlServer/start.sh where nothing listens on its port yet.
''' </summary>
Public Class StandInDatabase
    Public Const Server As String = "Data Source=127.0.0.1,14333;User ID=sa;Password=WelleRio#1"
    Public Const Master As String = Server & ";Database=master"
    Public ReadOnly Name As String
    Public ReadOnly ConnectionString As String

    ''' <summary>A new database named by prefix and eight hex digits.</summary>
    Public Sub New(prefix As String)
        EnsureServer()
        Name = NewName(prefix)
        Using cn As New SqlClient.SqlConnection(Master)
            cn.Open()
            Call New SqlClient.SqlCommand("CREATE DATABASE [" & Name & "]", cn).ExecuteNonQuery()
        End Using
        ConnectionString = Server & ";Database=" & Name
        Execute(IO.File.ReadAllText(RepoFile("WelleRioLogin", "src", "script.sql")))
    End Sub

    Public Shared Function NewName(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Public Function Query(sql As String, ParamArray values() As Object) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            Call New SqlClient.SqlDataAdapter(Command(sql, cn, values)).Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>Runs a statement; with "SELECT @@IDENTITY" appended, returns the new row's id.</summary>
    Public Function Execute(sql As String, ParamArray values() As Object) As Object
        Using cn As New SqlClient.SqlConnection(ConnectionString)
            cn.Open()
            Return Command(sql, cn, values).ExecuteScalar()
        End Using
    End Function

    Private Shared Function Command(sql As String, cn As SqlClient.SqlConnection, values() As Object) As SqlClient.SqlCommand
        Dim cmd As New SqlClient.SqlCommand(sql, cn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    ''' <summary>A path in the repository the tests run from.</summary>
    Public Shared Function RepoFile(ParamArray parts() As String) As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar)
        Do Until IO.Directory.Exists(IO.Path.Combine(dir, "WelleRioLogin"))
            dir = IO.Path.GetDirectoryName(dir)
        Loop
        Return IO.Path.Combine({dir}.Concat(parts).ToArray())
    End Function

    Private Shared Function Listening() As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", 14333)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    Public Shared Sub EnsureServer()
        If Listening() Then Exit Sub
        Process.Start(New ProcessStartInfo("bash", """" & RepoFile("stubs", "SqlServer", "start.sh") & """") With {.UseShellExecute = False}).WaitForExit()
        If Not Listening() Then Throw New Exception("SQL Server stand-in did not start")
    End Sub
End Class
