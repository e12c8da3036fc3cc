Option Strict Off

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' For the main program's tests: a database of its own on the SQL Server stand-in, made from the
''' shipped script.sql, and the WelleRioConfiguration.xml beside the running program pointing at it.
''' </summary>
Public Class MainDb
    Implements IDisposable

    Public Const Server As String = "Data Source=127.0.0.1,14333;User ID=sa;Password=WelleRio#1"
    Private Shared mServer As Process
    Public ReadOnly ConnectionString As String

    Public Sub New()
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(root, "001_MelleTo"))
            root = IO.Path.GetDirectoryName(root.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        EnsureServer(root)
        Dim name As String = "MelleToTests" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Using cn As New SqlClient.SqlConnection(Server & ";Database=master")
            cn.Open()
            Call New SqlClient.SqlCommand("CREATE DATABASE [" & name & "]", cn).ExecuteNonQuery()
        End Using
        ConnectionString = Server & ";Database=" & name
        Execute(IO.File.ReadAllText(IO.Path.Combine(root, "006_WelleRioLogin", "src", "script.sql")))
    End Sub

    ''' <summary>
    ''' frmMain, shown, as its Load leaves it. Load's handler is taken off (its start reads the
    ''' test host's own command line and would End the process) and its steps run here: the start
    ''' as CheckSoftwareConfiguration runs it, with the values the command line /user= /pwd= gives
    ''' and the licence check cleared as the code does for an unlimited licence, then the rest of
    ''' Load. Returns Nothing where the start ends the program.
    ''' </summary>
    Public Function StartMain(Optional userId As String = "1", Optional password As String = "changeme") As frmMain
        ' The file sits beside the test host, which all test classes share: written for this
        ' database just before the start reads it. The reader skips element names on line 2, as in
        ' the files the program writes itself.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "WelleRioConfiguration.xml"),
            "<?xml version=""1.0"" standalone=""yes""?>" & vbLf & "<NewDataSet xmlns=""WelleRioConfiguration"">" & vbLf &
            "  <DatabaseParameters>" & vbLf & "    <DatabaseType>SQL</DatabaseType>" & vbLf &
            "    <DatabaseConnection>" & Security.SecurityElement.Escape(ConnectionString) & "</DatabaseConnection>" & vbLf &
            "  </DatabaseParameters>" & vbLf & "</NewDataSet>" & vbLf)
        Execute("UPDATE mntConfiguration SET mntLicenceKey = @p0", "TESTKEY")
        Velvidex.mbAccessDatabase = False
        Velvidex.mbLicenceCheckOn = False
        Velvidex.mbLicenceFailure = False
        ' As in a new process: no node selected yet (node tags repeat between the classes' databases).
        Velvidex.mstrCurrentTagID = Nothing
        Velvidex.aVelvidexModule = Velvidex.VelvidexModule.WelleRio
        Velvidex.VelvidexUser = New Velvidex.User With {.UserID = userId, .UserPassword = password}
        If Not (modWelleRioXMLGeneral.PopulateConfigParameters() AndAlso VelvidexUtilities.GetDatabaseParameters() AndAlso
                VelvidexUtilities.GetUsersDatabaseDetails() AndAlso
                (Not Velvidex.mbUserAccessTable OrElse VelvidexUtilities.RetrieveUserAccessLevels())) Then Return Nothing
        Dim frm As New frmMain
        GetType(Form).GetEvent("Load").RemoveEventHandler(frm, [Delegate].CreateDelegate(GetType(EventHandler), frm,
            GetType(frmMain).GetMethod("frmMainLoad", BindingFlags.NonPublic Or BindingFlags.Instance)))
        frm.Show()
        VelvidexUtilities.PopulateReferenceData()
        Assert.True(frm.PopulateTreeView())
        frm.sbrMain.Panels(0).Text = Velvidex.VelvidexUser.UserName
        frm.sbrMain.Panels(2).Text = If(Velvidex.mbReadOnly, "Read Only", "")
        For Each name As String In {"InitialiseMenus", "PopulateComboBoxes", "PopulateTabStructure", "InitialiseAttendeeDataGrid", "InitialiseActionUpdatesDataGrid"}
            Handler(frm, name)
        Next
        For Each flag As String In {"mbMinutesModified", "mbSequenceModified", "mbActionsModified"}
            GetType(frmMain).GetField(flag, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, False)
        Next
        Return frm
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

    Private Shared Function Listening() As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", 14333)
                Return True
            End Using
        Catch
            Return False
        End Try
    End Function

    Private Shared Sub EnsureServer(root As String)
        If Listening() Then Exit Sub
        Dim dll As String = IO.Directory.GetFiles(IO.Path.Combine(root, "stubs", "SqlServer", "bin"), "SqlServerStandIn.dll", IO.SearchOption.AllDirectories).First()
        Dim data As String = IO.Path.Combine(IO.Path.GetTempPath(), "mellento-sql-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        IO.Directory.CreateDirectory(data)
        mServer = Process.Start(New ProcessStartInfo("dotnet", """" & dll & """ --port 14333 --instance WELLERIO --data """ & data & """") With {.UseShellExecute = False})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() If Not mServer.HasExited Then mServer.Kill()
        For i As Integer = 1 To 100
            If Listening() Then Exit Sub
            Threading.Thread.Sleep(200)
        Next
        Throw New Exception("SQL Server stand-in did not start")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

''' <summary>
''' Answers what a job opens: a WinForms timer on the job's own thread closes every message box
''' (keeping its text) and acts once on each awaited form, posting the action so that nested
''' dialogs keep being answered.
''' </summary>
Public Class Answerer
    Private ReadOnly mTimer As New Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly mActions As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly mSeen As New HashSet(Of Form)
    Public ReadOnly Messages As New List(Of String)

    Public Sub OnForm(Of T As Form)(act As Action(Of T))
        mActions(GetType(T)) = Sub(f) act(DirectCast(f, T))
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse mSeen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                mSeen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = DialogResult.OK
            ElseIf mActions.ContainsKey(f.GetType()) Then
                mSeen.Add(f)
                Dim act As Action(Of Form) = mActions(f.GetType())
                mActions.Remove(f.GetType())
                f.BeginInvoke(New MethodInvoker(Sub() act(f)))
            End If
        Next
    End Sub

    ''' <summary>Runs a job on a thread of its own with an answerer; returns the message boxes' texts.</summary>
    Public Shared Function Run(setup As Action(Of Answerer), job As Action) As List(Of String)
        Dim err As Exception = Nothing
        Dim a As Answerer = Nothing
        Dim t As New Threading.Thread(Sub()
                                          a = New Answerer
                                          AddHandler a.mTimer.Tick, AddressOf a.OnTick
                                          a.mTimer.Start()
                                          Try
                                              setup(a)
                                              job()
                                          Catch ex As Exception
                                              err = ex
                                          Finally
                                              a.mTimer.Stop()
                                          End Try
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromSeconds(90)) Then Throw New TimeoutException("job did not end; messages: " & String.Join(" | ", a.Messages))
        If err IsNot Nothing Then Throw New Exception(err.ToString(), err)
        Return a.Messages
    End Function
End Class

''' <summary>What the main window's tests reach in frmMain: its tree nodes, its own handlers, its file dialogs.</summary>
Public Module MainWindow
    Public Function FindNode(nodes As TreeNodeCollection, tag As String) As TreeNode
        For Each n As TreeNode In nodes
            If CStr(n.Tag) = tag Then Return n
            Dim found As TreeNode = FindNode(n.Nodes, tag)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>Calls one of frmMain's own (private) members, as its event or Load would.</summary>
    Public Function Handler(frm As frmMain, name As String, ParamArray args() As Object) As Object
        Return GetType(frmMain).GetMethod(name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, args)
    End Function

    ''' <summary>Answers the next file dialog (Mono's dialog form in Application.OpenForms) with a file.</summary>
    Public Sub AnswerFileDialog(path As String)
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Visible AndAlso f.GetType().Name = "DialogForm" Then
                                       t.Stop()
                                       Dim dlg As Object = f.GetType().GetField("owner", flags).GetValue(f)
                                       DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dlg), ComboBox).Text = path
                                       f.BeginInvoke(New MethodInvoker(Sub() DirectCast(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dlg), Button).PerformClick()))
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub
End Module
