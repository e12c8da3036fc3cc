' Builds a set of meeting minutes as a new Word document through COM automation, drawing on form
' fields, the attendee grid, the actions in MeetingSequence and the action-update rows loaded from
' the database. After checking the required fields, it starts a hidden Word instance and writes a
' heading in the page header. It then adds these tables in a fixed order: meeting details,
' present, apologies, prepared by, distribution and next meeting. A page break follows, then the
' action table. All writing goes through one Word Selection, so the order of TypeText and cell
' moves decides the layout. Option Strict Off allows the late-bound conversions and comparisons
' used throughout.
Option Strict Off
Option Explicit On

Imports CalreTia
Imports BINumerics

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core

Imports Word = Microsoft.Office.Interop.Word
Imports VBE = Microsoft.Vbe.Interop

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads its input from form controls and form-level
    ''' state (mstrCurrentSelectionType, mintCurrentSequenceId, MeetingSequence) and reports
    ''' problems only through message boxes.
    ''' </summary>
    Private Sub GenerateBraleVexMinutesDocument()

        Dim dtMinutesUpdates As DataTable

        ' From here on, any run-time error jumps to ErrProc. That includes COM errors raised by
        ' Word and failed implicit casts allowed by Option Strict Off.
        On Error GoTo ErrProc

        Dim objRow As DataRow
        ' Set only when the update query returns at least one row. It guards every later use of
        ' dtMinutesUpdates, which stays Nothing when the query yields no table.
        Dim blnHasUpdates As Boolean = False

        ' The four checks run in order and stop at the first failure, switching to the minutes
        ' tab. Val treats empty or non-numeric text as 0, so both "" and "abc" fail this check.
        If Val(txtSequenceId.Text) = 0 Then
            MsgBox("Please select a meeting sequence.", MsgBoxStyle.Exclamation, "WelleRio")
            Me.tabMinutesActions.SelectedTab = Me.tbpMinutes
            Exit Sub
        End If

        If txtSequenceTitle.Text = "" Then
            MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation, "WelleRio")
            Me.tabMinutesActions.SelectedTab = Me.tbpMinutes
            Me.txtSequenceTitle.Focus()
            Exit Sub
        End If

        ' A meeting counts as selected when the meeting code box carries a non-zero numeric Tag,
        ' whatever its text says; the text itself is checked next.
        If Val(Me.txtMeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting.", MsgBoxStyle.Exclamation, "WelleRio")
            Me.tabMinutesActions.SelectedTab = Me.tbpMinutes
            Me.lvwMinutesList.Focus()
            Exit Sub
        End If

        If txtMeetingCode.Text = "" Then
            MsgBox("Please enter a code for the selected meeting.", MsgBoxStyle.Exclamation, "WelleRio")
            Me.tabMinutesActions.SelectedTab = Me.tbpMinutes
            Me.lvwMinutesList.Focus()
            Exit Sub
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim ds As DataSet = New DataSet
        Dim dtTable As DataTable
        Dim blnSelect As Boolean
        Dim dtDate As Date
        Dim i As Integer
        Dim j As Integer
        Dim objAction As MinutesAction
        Dim intOwner As Integer
        Dim strStatus As String

        'load the minutes updates for this meeting
        Dim strSQL As String = "SELECT * FROM mtgMeetingActionUpdate " & _
            "WHERE mtgMeetingSequenceId = " & CStr(mintCurrentSequenceId) & " " & _
            "ORDER BY mtgActionUpdateDate DESC"
        ' The rows come back newest first because of the DESC ordering. That order carries through
        ' to how updates are listed under each action later.
        GetDataSet(ds, strSQL, Velvidex.SelectionType.None)
        If ds.Tables.Count > 0 Then
            dtMinutesUpdates = ds.Tables(0)
            If dtMinutesUpdates.Rows.Count > 0 Then
                blnHasUpdates = True
            End If
        End If

        ' Word is started hidden, and a blank document is added to it. It stays invisible until
        ' the document is finished, which is how ErrProc tells an unfinished run apart from a
        ' completed one. Margins are in points.
        Dim objWordApp As Word.Application = New Word.Application
        Dim objWordDocument As Word.Document
        Dim objDocuments As Word.Documents = objWordApp.Documents
        objWordDocument = objDocuments.Add
        With objWordDocument.PageSetup
            .LeftMargin = 56
            .TopMargin = 56
            .RightMargin = 50
            .BottomMargin = 56
        End With

        Dim objWord As Word.Application
        Dim objTable As Word.Table
        Dim strValue As String
        Dim strDate As String
        ' A second reference to the same Application. Each TypeText lands wherever the previous
        ' MoveRight, MoveDown or SelectCell left the single Selection.
        objWord = objWordApp

        'Set the font to use for the document
        objWord.Selection.Font.Name = "Arial"

        'switch to the header range (title page)
        objWord.ActiveDocument.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader

        'add the heading table
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 2)
        ' Tables.Add at the selection makes the new table the selection's first table, so
        ' Tables(1) picks it up. The reference is dropped once the layout is set, because cells
        ' are reached afterwards only by moving the selection. The column widths in this and every
        ' later table add up to 500.
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 200
        objTable.Columns(2).PreferredWidth = 300
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 60
        objTable = Nothing

        'populate the heading table
        objWord.Selection.SelectRow()
        ' Bold and 18 pt are applied to the whole selected row, so both heading cells share that
        ' format.
        objWord.Selection.Font.Bold = True
        objWord.Selection.Font.Size = 18
        objWord.Selection.SelectCell()
        objWord.Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
        objWord.Selection.TypeText("Meeting Minutes")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.SelectCell()
        objWord.Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight
        ' The logo is optional. If the bitmap is missing under the application path, the
        ' right-hand cell stays empty and no error is raised. The picture is embedded rather than
        ' linked.
        If System.IO.File.Exists(Velvidex.mstrApplicationPath & "Templates\WelleRioReportLogo.bmp") Then
            objWord.Selection.InlineShapes.AddPicture(Velvidex.mstrApplicationPath & "Templates\WelleRioReportLogo.bmp", False, True)
        End If

        'switch back to the main normal view
        objWord.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument

        'add a couple of paragraphs
        objWord.Selection.TypeParagraph()
        objWord.Selection.TypeParagraph()

        'reset the alignment and font size
        objWord.Selection.Font.Name = "Arial"
        objWord.Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
        ' Arial, left alignment and 10 pt apply to everything typed from here until a later step
        ' changes them.
        objWord.Selection.Font.Size = 10

        'add the meeting information table
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 2)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 100
        objTable.Columns(2).PreferredWidth = 400
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 25
        objTable = Nothing

        'populate the meeting information table
        objWord.Selection.SelectRow()
        objWord.Selection.Font.Bold = True
        strValue = ""
        ' The selection type chooses both the label and the lookup for the reference value. For
        ' example, "SPJ" gives "Project Ref." with GetProjectCode(txtSelectionId.Text), "INI" uses
        ' the same project lookup under its own label, and any other type prints "Ref." with
        ' "n/a".
        Select Case mstrCurrentSelectionType
            Case "ORG"
                objWord.Selection.TypeText("Org. Level Ref.")
                strValue = GetOrganisationCode(Me.txtSelectionId.Text)
            Case "PRG", "SPG"
                objWord.Selection.TypeText("Programme Ref.")
                strValue = GetProgrammeCode(Me.txtSelectionId.Text)
            Case "PRJ", "SPJ"
                objWord.Selection.TypeText("Project Ref.")
                strValue = GetProjectCode(Me.txtSelectionId.Text)
            Case "INI"
                objWord.Selection.TypeText("Initiative Ref.")
                strValue = GetProjectCode(Me.txtSelectionId.Text)
            Case Else
                objWord.Selection.TypeText("Ref.")
                strValue = "n/a"
        End Select
        objWord.Selection.SelectCell()
        objWord.Selection.Font.Bold = True
        ' This table is filled as label/value pairs. Each MoveRight from the last cell makes Word
        ' append a row, so reference, name, meeting number, date and venue end up as five two-cell
        ' rows.
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText(strValue)

        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        Select Case mstrCurrentSelectionType
            Case "ORG"
                objWord.Selection.TypeText("Org. Level Name")
            Case "PRG", "SPG"
                objWord.Selection.TypeText("Programme Name")
            Case "PRJ", "SPJ"
                objWord.Selection.TypeText("Project Name")
            Case "INI"
                objWord.Selection.TypeText("Initiative Name")
            Case Else
                objWord.Selection.TypeText("Name")
        End Select
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText(txtSequenceLevelName.Text)

        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Meeting No.")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        ' The meeting number joins the sequence title and the meeting code; for example, a title
        ' of "Steering" and a code of "M3" print "Steering - M3".
        objWord.Selection.TypeText(txtSequenceTitle.Text & " - " & txtMeetingCode.Text)
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Date")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText(FormatDate(Me.dtpMeetingDate.Value, 4))
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Venue")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText(txtMeetingActualLocation.Text)

        'add the list of attendees present
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)
        objWord.Selection.TypeParagraph()
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 5)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 100
        objTable.Columns(2).PreferredWidth = 140
        objTable.Columns(3).PreferredWidth = 60
        objTable.Columns(4).PreferredWidth = 140
        objTable.Columns(5).PreferredWidth = 60
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 25
        objTable = Nothing
        objWord.Selection.Font.Bold = True
        ' The header row has "Present" in column 1 followed by two Name/(Initials) pairs, so each
        ' row can hold two attendees.
        objWord.Selection.SelectRow()
        objWord.Selection.TypeText("Present")
        objWord.Selection.SelectCell()
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Name")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("(Initials)")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Name")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("(Initials)")
        ' This implicit cast is allowed by Option Strict Off. If the grid is bound to something
        ' other than a DataTable, the cast fails and ErrProc runs. The same table feeds the
        ' present, apologies and distribution lists.
        dtTable = Me.dtgMeetingAttendees.DataSource
        j = 0
        If dtTable IsNot Nothing Then
            For Each objRow In dtTable.Rows
                ' The flags are compared as text, so only a value whose string form is "1" counts;
                ' DBNull (which gives "") and "True" do not.
                If objRow("mtgAttendeeAttended").ToString = "1" Then
                    objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    objWord.Selection.Font.Bold = 0
                    ' For even j, the MoveRight above has appended a new row, and its first cell
                    ' is left blank under the label column; for odd j it lands in column 4. Trace:
                    ' j=0 fills cells 2-3 of row 2, j=1 fills cells 4-5, and j=2 appends row 3 and
                    ' fills its cells 2-3.
                    If j Mod 2 = 0 Then
                        objWord.Selection.TypeText("")
                        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    End If
                    strValue = objRow("mtgAttendeeID").ToString
                    ' The name comes from the personnel reference lookup and the initials from
                    ' GetPersonReportInitials, both keyed by the same attendee ID.
                    strValue = GetReferenceText(strValue, "mntPersonnel", False, 1)
                    objWord.Selection.Font.Bold = 0
                    objWord.Selection.TypeText(strValue)
                    objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    strValue = objRow("mtgAttendeeID").ToString
                    strValue = GetPersonReportInitials(strValue, True)
                    objWord.Selection.Font.Bold = 0
                    objWord.Selection.TypeText(strValue)
                    j = j + 1
                End If
            Next
        End If
        ' When there are fewer than 10 attendees, extra blank cells are added. Each pass types
        ' nothing and steps two cells forward, appending rows past the end; with no attendees that
        ' is 20 cell moves.
        If j < 10 Then
            For i = 1 To (10 - j)
                objWord.Selection.TypeText("")
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.TypeText("")
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
            Next
        End If

        'add the list of attendees with apologies
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)
        objWord.Selection.TypeParagraph()
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 5)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 100
        objTable.Columns(2).PreferredWidth = 140
        objTable.Columns(3).PreferredWidth = 60
        objTable.Columns(4).PreferredWidth = 140
        objTable.Columns(5).PreferredWidth = 60
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 25
        objTable = Nothing
        objWord.Selection.Font.Bold = True
        objWord.Selection.SelectRow()
        objWord.Selection.TypeText("Apologies")
        objWord.Selection.SelectCell()
        ' This table has no column headings; the first apology goes straight into cells 2 and 3
        ' beside the "Apologies" label.
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objRow = Nothing
        j = 0
        If dtTable IsNot Nothing Then
            For Each objRow In dtTable.Rows
                If objRow("mtgAttendeeApologyReceived").ToString = "1" Then
                    objWord.Selection.Font.Bold = 0
                    ' Unlike the present list, the cursor moves on after the initials, so j=1 ends
                    ' in the first cell of a new row; this extra step for even j above zero skips
                    ' that label cell. Trace: j=0 fills cells 2-3, j=1 fills cells 4-5, and j=2
                    ' skips cell 1 of row 2 and fills its cells 2-3.
                    If (j Mod 2 = 0) And (j <> 0) Then
                        objWord.Selection.TypeText("")
                        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    End If
                    strValue = objRow("mtgAttendeeID").ToString
                    strValue = GetReferenceText(strValue, "mntPersonnel", False, 1)
                    objWord.Selection.Font.Bold = 0
                    objWord.Selection.TypeText(strValue)
                    objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    strValue = objRow("mtgAttendeeID").ToString
                    strValue = GetPersonReportInitials(strValue, True)
                    objWord.Selection.Font.Bold = 0
                    objWord.Selection.TypeText(strValue)
                    objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    j = j + 1
                End If
            Next
        End If
        ' Padding works as for the present list: each pass moves two cells, up to six passes.
        If j < 6 Then
            For i = 1 To (6 - j)
                objWord.Selection.TypeText("")
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.TypeText("")
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
            Next
        End If

        'add the authorisation table
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)
        objWord.Selection.TypeParagraph()
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 2)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 100
        objTable.Columns(2).PreferredWidth = 400
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 25
        objTable = Nothing
        objWord.Selection.SelectRow()
        objWord.Selection.Font.Bold = True
        objWord.Selection.TypeText("Prepared by")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.SelectCell()
        objWord.Selection.Font.Bold = 0
        ' Calling ToString throws if the combo box has no selected value, which sends control to
        ' ErrProc. A value of "0" falls back to the signed-in user's ID, and an ID of "1" is
        ' turned into an empty string before the name lookup.
        strValue = cboMeetingMinutesCreatedBy.SelectedValue.ToString
        If strValue = "0" Then
            strValue = Velvidex.VelvidexUser.UserID.ToString
            If strValue = "1" Then
                strValue = ""
            End If
        End If
        strValue = GetReferenceText(strValue, "mntPersonnel", False, 1)
        objWord.Selection.TypeText(strValue)
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)

        'add the distribution table
        objWord.Selection.TypeParagraph()
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 3)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 100
        objTable.Columns(2).PreferredWidth = 200
        objTable.Columns(3).PreferredWidth = 200
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 25
        objTable = Nothing
        ' Row 1 holds the label, "All above plus:" and an empty third cell. The final MoveRight
        ' appends row 2 for the names.
        objWord.Selection.SelectRow()
        objWord.Selection.Font.Bold = True
        objWord.Selection.TypeText("Distribution")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.SelectCell()
        objWord.Selection.Font.Bold = 0
        objWord.Selection.TypeText("All above plus:")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objRow = Nothing
        j = 0
        If dtTable IsNot Nothing Then
            For Each objRow In dtTable.Rows
                ' A person gets a copy when they are marked for one and either did not attend or
                ' sent apologies. Someone who attended without apologies is already listed as
                ' present and is left out. Or evaluates both flags, while AndAlso skips the copy
                ' test when that part is False.
                If ((objRow("mtgAttendeeAttended").ToString <> "1") Or (objRow("mtgAttendeeApologyReceived").ToString = "1")) AndAlso (objRow("mtgAttendeeCopy").ToString = "1") Then
                    ' Names fill columns 2 and 3. For even j, the first cell of a new row is
                    ' skipped; for odd j, the name goes into column 3 and the MoveRight after it
                    ' opens the next row.
                    If j Mod 2 = 0 Then
                        objWord.Selection.TypeText("")
                        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    End If
                    objWord.Selection.Font.Bold = 0
                    strValue = objRow("mtgAttendeeID").ToString
                    strValue = GetReferenceText(strValue, "mntPersonnel", False, 1)
                    objWord.Selection.Font.Bold = 0
                    objWord.Selection.TypeText(strValue)
                    objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                    j = j + 1
                End If
            Next
        End If
        ' Each pass here moves a single cell, so this padding adds at most six blank cells, not
        ' six name pairs.
        If j < 6 Then
            For i = 1 To (6 - j)
                objWord.Selection.TypeText("")
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
            Next
        End If

        'add the next meeting table
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)
        objWord.Selection.TypeParagraph()
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 3)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 100
        objTable.Columns(2).PreferredWidth = 200
        objTable.Columns(3).PreferredWidth = 200
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
        objTable.Range.Cells.Height = 25
        objTable = Nothing
        objWord.Selection.SelectRow()
        objWord.Selection.Font.Bold = True
        ' The Next Meeting row only prints the "Date:" and "Venue:" labels; no values are filled
        ' in.
        objWord.Selection.TypeText("Next Meeting")
        objWord.Selection.SelectCell()
        objWord.Selection.Font.Bold = True
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Date:")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.SelectCell()
        objWord.Selection.Font.Bold = True
        objWord.Selection.TypeText("Venue:")

        'add a page break
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)
        objWord.Selection.TypeParagraph()
        ' The page break starts the action table on a new page after the details section.
        objWord.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
        objWord.Selection.TypeParagraph()

        'add a minutes table
        objWord.Selection.ParagraphFormat.SpaceBefore = 2
        objWord.Selection.Tables.Add(objWord.Selection.Range, 1, 5)
        objTable = objWord.Selection.Tables(1)
        objTable.Columns(1).PreferredWidth = 50
        objTable.Columns(2).PreferredWidth = 275
        objTable.Columns(3).PreferredWidth = 55
        objTable.Columns(4).PreferredWidth = 55
        objTable.Columns(5).PreferredWidth = 65
        objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
        objTable.Range.Cells.Height = 25
        objTable = Nothing
        objWord.Selection.SelectRow()
        objWord.Selection.Font.Bold = True
        objWord.Selection.TypeText("Ref.")
        objWord.Selection.SelectCell()
        objWord.Selection.Font.Bold = True
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Action")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Owner")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Status")
        objWord.Selection.MoveRight(Word.WdUnits.wdCell)
        objWord.Selection.TypeText("Target")
        ' Starting from the last header cell, each selected action's first MoveRight appends one
        ' new row, so the table grows by one row per listed action.
        For Each objAction In MeetingSequence.Actions
            blnSelect = False
            ' strStatus holds the raw status code for the selection test and is replaced with
            ' display text only after the Action cell is written.
            strStatus = objAction.ActionStatus
            'select the actions of this meeting and those not yet closed
            If Val(Me.txtMeetingCode.Tag) = 0 Then
                blnSelect = True
            Else
                If objAction.MeetingId = Val(Me.txtMeetingCode.Tag) Then
                    blnSelect = True
                End If
                If strStatus <> "C" Then
                    blnSelect = True
                End If
            End If
            If blnSelect Then
                'add the details
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.SelectRow()
                objWord.Selection.Font.Bold = 0
                objWord.Selection.TypeText(objAction.ActionCode)
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.TypeText(objAction.ActionDetails)

                'if this meeting has updates, add them
                If blnHasUpdates Then
                    objRow = Nothing
                    For Each objRow In dtMinutesUpdates.Rows
                        ' With Option Strict Off, the column value is compared late-bound against
                        ' the action ID.
                        If objAction.ActionId = objRow("mtgActionId") Then
                            strValue = FormatDate(objRow("mtgActionUpdateDate"), FormatDateType.DisplayDate) & ": "
                            strValue = strValue & objRow("mtgActionUpdateDetails").ToString
                            objWord.Selection.TypeParagraph()
                            objWord.Selection.TypeText(strValue)
                        End If
                    Next
                End If

                intOwner = objAction.ActionOwner
                strValue = intOwner.ToString
                ' An owner of 0 means no owner, so the cell is left blank without calling the
                ' initials lookup.
                If Val(strValue) <> 0 Then
                    strValue = GetPersonReportInitials(strValue, False)
                Else
                    strValue = ""
                End If
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.TypeText(strValue)
                ' The status code is converted to its display text through the mntMinutesStatus
                ' reference list.
                strStatus = GetReferenceText(strStatus, "mntMinutesStatus", False, 0)
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.TypeText(strStatus)
                strDate = ""
                dtDate = objAction.ActionTargetDate
                ' DateTime.MinValue stands for no target date and prints as an empty cell.
                If dtDate <> System.DateTime.MinValue Then
                    strDate = FormatDate(dtDate, FormatDateType.DisplayDate)
                End If
                objWord.Selection.MoveRight(Word.WdUnits.wdCell)
                objWord.Selection.TypeText(strDate)
            End If
        Next
        objWord.Selection.MoveDown(Word.WdUnits.wdLine)
        objWord.Selection.TypeParagraph()

        ' Only the reference is released here; Word itself keeps running.
        objWord = Nothing

        Me.Refresh()


        ' Word is shown only after the whole document has been built, and it is left open with the
        ' unsaved document. Once it is visible, ErrProc no longer quits it.
        objWordApp.ActiveWindow.ActivePane.View.Zoom.Percentage = 100
        objWordApp.Visible = True

        objWorddocument = Nothing
        objWordApp = Nothing


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrProc:
        ' Any error in the steps above ends here, including errors raised by Word. If Word was
        ' started but not yet shown, it is closed without saving the document built so far.
        MsgBox("An error has occurred creating the set of minutes document.", MsgBoxStyle.Critical, "WelleRio")
        ' If the error happened before Word was started, objWordApp is still Nothing and nothing
        ' is closed.
        If objWordApp IsNot Nothing Then
            If Not objWordApp.Visible Then
                objWordApp.Quit(Word.WdSaveOptions.wdDoNotSaveChanges)
            End If
        End If
        objWorddocument = Nothing
        objWordApp = Nothing
        Exit Sub

    End Sub

End Class
