Option Strict Off

''' <summary>The main program's start, licence entry and About, through its own code, behind the licence check.</summary>
Public Class StartTests
    Implements IClassFixture(Of MainDb)

    ''' <summary>
    ''' The database fixture that xUnit creates through IClassFixture and passes to this
    ''' constructor; one instance serves every test in this class.
    ''' </summary>
    Private ReadOnly mDb As MainDb

    Public Sub New(db As MainDb)
        mDb = db
    End Sub

    ''' <summary>
    ''' Flattens the tree depth-first, adding each node's text before its children's by recursing
    ''' through n.Nodes, so Organisation &gt; Division North &gt; Harbour Programme gives those
    ''' three in that order; an empty collection gives an empty list.
    ''' </summary>
    Private Shared Function Texts(nodes As TreeNodeCollection) As List(Of String)
        Dim result As New List(Of String)
        For Each n As TreeNode In nodes
            result.Add(n.Text)
            result.AddRange(Texts(n.Nodes))
        Next
        Return result
    End Function

    <Fact>
    Public Sub StartFillsTheTreeFromTheDatabase()
        ' Each insert feeds its new id into the next: the programme's parent is the new division,
        ' the project hangs off both, and the meeting sequence is tied to the programme through
        ' level 'PRG'; CInt turns the @@IDENTITY scalar into an Integer.
        Dim org As Integer = CInt(mDb.Execute("INSERT INTO orgOrganisation (orgOrganisationName, orgOrganisationCode, orgParentOrgID, orgDisabled) VALUES (@p0, 'DIV', 1, 0); SELECT @@IDENTITY", "Division North"))
        Dim prg As Integer = CInt(mDb.Execute("INSERT INTO prgProgramme (prgProgrammeName, prgProgrammeCode, prgProgParentOrgID, prgProgSubProgramme, prgProgParentProgID, prgProgDisabled) VALUES (@p0, 'PG1', @p1, 0, 0, 0); SELECT @@IDENTITY", "Harbour Programme", org))
        mDb.Execute("INSERT INTO prjProject (prjProjectName, prjProjectCode, prjProjectParentProgID, prjProjectParentOrgID, prjProjectParentProjectID, prjProjectSubProject, prjProjectInitiative, prjProjectDisabled) VALUES (@p0, 'PJ1', @p1, @p2, 0, 0, 0, 0)", "Quay Project", prg, org)
        mDb.Execute("INSERT INTO mtgMeetingSequence (mtgMeetingLevel, mtgMeetingLevelId, mtgMeetingTitle, mtgSequenceDisabled) VALUES ('PRG', @p0, @p1, 0)", prg, "Harbour Board")
        Dim tree As List(Of String) = Nothing
        ' Answerer.Run runs the job on an STA thread of its own, so the form is built, read and
        ' disposed inside it, and the node texts are copied out before disposal.
        Dim messages = Answerer.Run(Sub()
                                        Using frm As frmMain = mDb.StartMain()
                                            tree = Texts(frm.tvwMainLeft.Nodes)
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        ' Both sides are sorted, so this checks which five texts appear, not their order or
        ' nesting.
        Assert.Equal({"Organisation", "Division North", "Harbour Programme", "Harbour Board", "Quay Project"}.OrderBy(Function(s) s), tree.OrderBy(Function(s) s))
        Assert.Equal("admin", Velvidex.VelvidexUser.UserName)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim frm As frmMain = Nothing
        ' No form is awaited here; the refusal's message box is closed by Answerer and its text
        ' captured, and StartMain returns Nothing, so frm stays Nothing.
        Dim messages = Answerer.Run(Sub() frm = mDb.StartMain("1", "wrong"))
        Assert.Null(frm)
        Assert.Equal({"User details not recognised."}, messages)
    End Sub

    <Fact>
    Public Sub LicenceEntryRefusesAnInvalidKey()
        ' The setup registers one action for the licence-entry form, run once when it shows;
        ' Cancel must follow the refused OK, or the dialog stays open until Run's 90-second
        ' timeout.
        Dim messages = Answerer.Run(Sub(a)
                                        a.OnForm(Of frmWelleRioLicenceEntry)(Sub(f)
                                                                                 f.txtLicense1.Text = "AB"
                                                                                 f.txtLicense2.Text = "CDEFG"
                                                                                 f.txtLicense3.Text = "HIJKL"
                                                                                 f.txtLicense4.Text = "MNOPQ"
                                                                                 f.txtLicense5.Text = "RSTUV"
                                                                                 f.btnOK.PerformClick()
                                                                                 f.btnCancel.PerformClick()
                                                                             End Sub)
                                    End Sub,
                                    Sub()
                                        ' The main start runs and its form is disposed before the
                                        ' licence dialog is shown modally on the same thread.
                                        mDb.StartMain().Dispose()
                                        Using f As New frmWelleRioLicenceEntry
                                            f.ShowDialog()
                                        End Using
                                    End Sub)
        Assert.Equal({"Invalid license key entered."}, messages)
        ' After the refusal, the in-memory key and the stored mntLicenceKey are both still
        ' TESTKEY.
        Assert.False(Velvidex.mbNewLicenceEntered)
        Assert.Equal("TESTKEY", Velvidex.mstrLicenceKey)
        Assert.Equal("TESTKEY", mDb.Query("SELECT mntLicenceKey FROM mntConfiguration").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub AboutSavesTheLicenceHolder()
        ' Answerer posts each action, so the About action can block inside the button click while
        ' the timer still answers the input box; OK on About is clicked only after that click
        ' returns.
        Dim messages = Answerer.Run(Sub(a)
                                        a.OnForm(Of frmVelvidexAbout)(Sub(f)
                                                                          f.btnLicenceCompany.PerformClick()
                                                                          f.btnOK.PerformClick()
                                                                      End Sub)
                                        a.OnForm(Of frmInputBox)(Sub(f)
                                                                     ' The text is typed into the first control of
                                                                     ' grpFieldName.
                                                                     f.grpFieldName.Controls(0).Text = "Harbour Trust Ltd"
                                                                     f.btnOK.PerformClick()
                                                                 End Sub)
                                    End Sub,
                                    Sub()
                                        mDb.StartMain().Dispose()
                                        Using f As New frmVelvidexAbout
                                            f.ShowDialog()
                                        End Using
                                    End Sub)
        Assert.Empty(messages)
        ' Reading mntConfiguration back shows the holder was written to the database.
        Assert.Equal("Harbour Trust Ltd", mDb.Query("SELECT mntLicenceCompany FROM mntConfiguration").Rows(0)(0))
    End Sub
End Class
