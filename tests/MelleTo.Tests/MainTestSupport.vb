Option Strict Off

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' For the main program's tests: a database of its own on the SQL Server stand-in, made from the
''' shipped script.sql, and the WelleRioConfiguration.xml beside the running program pointing at it.
''' </summary>
Public Class MainDb
    Inherits StandInDatabase

    Public Sub New()
        MyBase.New("MelleToTests")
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
        ' A job thread takes the machine's invariant culture, whose dates CDate reads month first while
        ' the program (any culture but en-US) writes them day first: run as a British user.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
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

    ''' <summary>A sequence at a level with one minute on 2 March 2026, expected 09:00 to 10:30; returns the sequence and minute ids.</summary>
    Public Function NewMinute(title As String, Optional level As String = "PRG", Optional subProgramme As Integer = 0) As Integer()
        Dim prg As Integer = CInt(Execute("INSERT INTO prgProgramme (prgProgrammeName, prgProgrammeCode, prgProgParentOrgID, prgProgSubProgramme, prgProgParentProgID, prgProgDisabled) VALUES (@p0, 'PG', 1, @p1, 0, 0); SELECT @@IDENTITY", title & " Programme", subProgramme))
        Dim seq As Integer = CInt(Execute("INSERT INTO mtgMeetingSequence (mtgMeetingLevel, mtgMeetingLevelId, mtgMeetingTitle, mtgMeetingFrequency, mtgMeetingDay, mtgSequenceDisabled) VALUES (@p0, @p1, @p2, 'M', 0, 0); SELECT @@IDENTITY", level, prg, title))
        Dim mtg As Integer = CInt(Execute("INSERT INTO mtgMeetingMinutes (mtgMeetingSequenceId, mtgMeetingCode, mtgMeetingMinutesCreatedBy, mtgMeetingActualVenue, mtgMeetingNotes, mtgMeetingDate, mtgMeetingExpectedStart, mtgMeetingExpectedEnd) VALUES (@p0, @p1, 1, 'Room 1', '', @p2, @p3, @p4); SELECT @@IDENTITY",
                                          seq, title.Substring(0, 3) & "-1", #3/2/2026#, #3/2/2026 9:00:00 AM#, #3/2/2026 10:30:00 AM#))
        Return {seq, mtg}
    End Function

    ''' <summary>An attendee of a minute, with its Attended and Copy flags.</summary>
    Public Sub NewAttendee(mtg As Integer, person As Integer, attended As Integer, copy As Integer)
        Execute("INSERT INTO mtgMeetingAttendee (mtgMeetingId, mtgAttendeeId, mtgAttendeeAttended, mtgAttendeeApologyReceived, mtgAttendeeAbsent, mtgAttendeeCopy) VALUES (@p0, @p1, @p2, 0, 0, @p3)", mtg, person, attended, copy)
    End Sub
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

    ''' <summary>Opens the sequence from the tree and selects its first minute.</summary>
    Public Sub OpenMinute(frm As frmMain, seq As Integer)
        frm.tvwMainLeft.SelectedNode = FindNode(frm.tvwMainLeft.Nodes, "MS" & seq)
        frm.lvwMinutesList.Items(0).Selected = True
        Handler(frm, "lvwMinutesListClick", frm.lvwMinutesList, EventArgs.Empty)
    End Sub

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
