' Builds a minutes document for the selected meeting by starting a hidden Word instance and typing
' headings, text and tables through its Selection. The content comes from the form's controls, the
' attendee grid's DataTable, the MeetingSequence.Actions collection and one query of action
' updates for the current sequence. The steps run in a fixed order: validate input, load updates,
' create the document, then the header, the four attendance lists, the purpose, the actions table,
' the notes and the next-meeting form. Every step assumes the cursor is where the previous step
' left it, so moving or inserting a block changes where later text and tables land. On any error
' the user is told, and a still-hidden Word instance is closed.
Option Explicit On

Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Vbe.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Security.Principal
Imports CalreTia

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing and never saves a file; the only result is a visible, unsaved Word document
    ''' handed to the user at the end.
    ''' </summary>
    Private Sub GenerateStandardMinutesDocument()

        ' Any runtime error, including COM failures raised by Word or bad casts on grid data,
        ' jumps to ErrorHandler.
        On Error GoTo ErrorHandler

        Dim blnIncludeAction As Boolean
        Dim blnDocumentCreated As Boolean
        Dim blnMoreUpdates As Boolean
        Dim dtMeetingAttendees As DataTable
        Dim drAttendees As DataRow
        Dim objMinutesAction As MinutesAction
        Dim drUpdate As DataRow
        Dim dtAttendees As DataTable
        Dim strAttendees As String
        Dim strStatus As String
        Dim strStatusCode As String
        Dim blnAttendeesSet As Boolean

        ' allow for situation where no selectedmeetingtodetails
        blnMoreUpdates = False
        ' Because this starts True, the border block at the end of each pass through the action
        ' loop runs for every action, whether or not that action is included.
        blnDocumentCreated = True

        ' Ensure that we have a suitable sequence and meeting code
        If Val(txtSequenceId.Text) = 0 Then
            ' Each check exits before Word is started, so a failed check leaves no Word process
            ' behind; switching the tab takes the user to the field that needs fixing.
            MsgBox("Please select a meeting sequence.", MsgBoxStyle.Exclamation, "WelleRio")
            tabMinutesActions.SelectedTab = tbpMinutes
            Exit Sub
        End If
        If txtSequenceTitle.Text = "" Then
            MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation, "WelleRio")
            tabMinutesActions.SelectedTab = tbpMinutes
            txtSequenceTitle.Focus()
            Exit Sub
        End If
        ' Val of the Tag reads the meeting id stored on the code box; an empty or non-numeric Tag
        ' gives 0, which counts as no meeting selected.
        If Val(txtMeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting.", MsgBoxStyle.Exclamation, "WelleRio")
            tabMinutesActions.SelectedTab = tbpMinutes
            lvwMinutesList.Focus()
            Exit Sub
        End If
        If txtMeetingCode.Text = "" Then
            MsgBox("Please enter a code for the selected meeting.", MsgBoxStyle.Exclamation, "WelleRio")
            tabMinutesActions.SelectedTab = tbpMinutes
            lvwMinutesList.Focus()
            Exit Sub
        End If

        ' The wait cursor covers the slow Word automation below and is reset just before the
        ' normal exit.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim strSQLQuery As String
        Dim dsActionUpdates As New DataSet
        Dim dtActionUpdates As DataTable

        ' Loads every update for the whole sequence in one query, newest first, so the per-action
        ' scan later lists each action's updates in descending date order.
        strSQLQuery = "SELECT * FROM mtgMeetingActionUpdate " & _
          "WHERE mtgMeetingSequenceId = " & mintCurrentSequenceId & " ORDER BY mtgActionUpdateDate DESC"
        GetDataSet(dsActionUpdates, strSQLQuery, Velvidex.SelectionType.None)
        If dsActionUpdates.Tables.Count > 0 Then
            dtActionUpdates = dsActionUpdates.Tables(0)
            ' blnMoreUpdates stays False when the query returns no table or no rows, which keeps
            ' the action loop from reading dtActionUpdates while it is unassigned.
            If dtActionUpdates.Rows.Count > 0 Then blnMoreUpdates = True
        End If

        Dim TempApp As Word.Application

        Dim doc As Word.Document

        ' The new instance stays hidden until the document is complete, so the user does not see
        ' the Selection-driven typing.
        TempApp = New Word.ApplicationClass

        doc = TempApp.Documents.Add()
        ' Margins are in points, so 56 points is about 0.78 inch (56 / 72); the bottom margin
        ' keeps the new document's default.
        doc.PageSetup.LeftMargin = 56
        doc.PageSetup.TopMargin = 56
        doc.PageSetup.RightMargin = 56

        ' Start with the meeting title
        With TempApp
            ' Formatting set on the Selection applies to the text typed after it, so each font or
            ' alignment change governs everything typed until the next change.
            .Selection.Font.Name = "Arial"
            .Selection.Font.Bold = True
            .Selection.Font.Size = 18
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Meeting Minutes")

            .Selection.TypeParagraph()
            .Selection.Font.Name = "Arial"
            .Selection.Font.Size = 12

            ' Joins sequence title and meeting code, e.g. a title of Board and code M3 gives
            ' "Board - M3".
            .Selection.TypeText(txtSequenceTitle.Text & " - " & txtMeetingCode.Text)
            .Selection.TypeParagraph()
            Dim strTempText As String
            strTempText = FormatDate(dtpMeetingDate.Value, 4)
            ' Each end of the range uses the actual time when its checkbox is ticked and the
            ' expected time otherwise; e.g. actual start unticked and actual end ticked prints the
            ' expected start and the actual end.
            strTempText = strTempText & " (" & FormatDate(IIf(dtpMeetingActualStart.Checked, dtpMeetingActualStart.Value, dtpMeetingExpectedStart.Value), 5) _
              & " to " & FormatDate(IIf(dtpMeetingActualEnd.Checked, dtpMeetingActualEnd.Value, dtpMeetingExpectedEnd.Value), 5) & ") "
            .Selection.TypeText(strTempText)
            .Selection.TypeParagraph()

            .Selection.TypeText(txtMeetingActualLocation.Text)
            .Selection.TypeParagraph()

            ' Now insert a table for the attendees
            .Selection.Font.Size = 10
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
            ' If the grid's DataSource holds some other type the cast throws and the handler runs;
            ' if it is Nothing every attendance list is skipped, but the empty tables are still
            ' inserted.
            dtMeetingAttendees = CType(dtgMeetingAttendees.DataSource, DataTable)
            .Selection.TypeParagraph()

            ' Tables.Add puts the table at the cursor, and Selection.Tables.Item(1) then refers to
            ' the table holding the cursor, which is how each block formats the table it has just
            ' added.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 250
                .Columns.Item(2).PreferredWidth = 300
                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5

                With .Borders(Word.WdBorderType.wdBorderTop)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorBlack
                End With
                With .Borders(Word.WdBorderType.wdBorderTop)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorBlack
                End With

            End With

            ' Typing an empty string over the selected row leaves this table blank, so it serves
            ' only as a bordered divider above the lists.
            .Selection.SelectRow()
            .Selection.TypeText("")

            .Selection.TypeParagraph()
            ' This table receives the attendee rows: the 70-point first column holds the label and
            ' the 200-point second column the names.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            ' minimize spacing between atendees and absence lists
            .Selection.ParagraphFormat.SpaceAfter = 0

            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 70
                .Columns.Item(2).PreferredWidth = 200
                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 0

                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleNone
                    .Color = Word.WdColor.wdColorWhite
                End With
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleNone
                    .Color = Word.WdColor.wdColorWhite
                End With

            End With

            ' Add the attendees
            If Not dtMeetingAttendees Is Nothing Then

                .Selection.Font.Bold = False
                strTempText = "Atendees:"
                blnAttendeesSet = False
                ' Each matching person fills one row. The label appears only in the first row
                ' because strTempText is cleared after use, and moving right out of the last cell
                ' starts the next row; e.g. attendees A, B and C give rows "Atendees: | A", " |
                ' B", " | C".
                For Each drAttendees In dtMeetingAttendees.Rows
                    ' Only a value whose text is exactly "1" counts; a DBNull converts to an empty
                    ' string and so counts as not attended.
                    If drAttendees("mtgAttendeeAttended").ToString = "1" Then
                        strStatusCode = (drAttendees("mtgAttendeeID")).ToString()
                        ' Names come from looking up the attendee id in mntPersonnel; all four
                        ' lists use the same lookup.
                        strStatus = CStr(GetReferenceText(strStatusCode, "mntPersonnel", False, 1))

                        .Selection.SelectRow()
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strTempText)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strStatus)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        strTempText = ""
                        blnAttendeesSet = True
                    End If
                Next

                ' When nobody qualifies, one row still carries the label with an empty name, so
                ' the heading is always printed.
                If blnAttendeesSet = False Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False
                    .Selection.TypeText(strTempText)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.Font.Bold = False
                    .Selection.TypeText("")
                    .Selection.ParagraphFormat.SpaceAfter = 0
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                End If
            End If

            ' next line of atendees
            .Selection.MoveDown()
            ' These moves take the cursor out of the attendee table before the next table is added
            ' below it.
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("")
            .Selection.TypeParagraph()
            .Selection.Tables.Add(.Selection.Range, 1, 2)

            ' minimize spacing between atendees and absence lists
            .Selection.ParagraphFormat.SpaceAfter = 0
            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 70
                .Columns.Item(2).PreferredWidth = 200
                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5

                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    ' The bottom rules are white, so they do not stand out against a white page.
                    .Color = Word.WdColor.wdColorWhite
                End With
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorWhite
                End With

            End With

            ' Add the absences
            If Not dtMeetingAttendees Is Nothing Then

                .Selection.Font.Bold = False
                ' Absent lists people marked absent who sent no apology; anyone with an apology
                ' goes under Apologies instead, so no one appears in both.
                strTempText = "Absent:"
                blnAttendeesSet = False
                For Each drAttendees In dtMeetingAttendees.Rows
                    ' The non-short-circuit And reads both columns for every row; a missing column
                    ' raises an error and control jumps to the handler.
                    If drAttendees("mtgAttendeeApologyReceived").ToString <> "1" _
                      And drAttendees("mtgAttendeeAbsent").ToString = "1" Then
                        strStatusCode = (drAttendees("mtgAttendeeID")).ToString()
                        strStatus = CStr(GetReferenceText(strStatusCode, "mntPersonnel", False, 1))

                        .Selection.SelectRow()
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strTempText)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strStatus)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        strTempText = ""
                        blnAttendeesSet = True
                    End If
                Next

                ' Unlike the attendee and apology fallbacks, this branch stops after bolding the
                ' first cell and does not move right, so no row is appended after the label.
                If blnAttendeesSet = False Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False
                    .Selection.TypeText(strTempText)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True
                End If
            End If


            ' Two downward moves take the cursor below the absence table before the paragraph
            ' break that separates the next table.
            .Selection.MoveDown()
            .Selection.MoveDown()
            .Selection.TypeParagraph()


            ' Now insert a table for the apologies
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            ' A spacer table like the one above the attendee list; it is selected and blanked
            ' straight after formatting.
            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 250
                .Columns.Item(2).PreferredWidth = 300
                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5

                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorWhite
                End With
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorBlack
                End With

            End With

            .Selection.SelectRow()
            .Selection.TypeText("")
            ' minimize spacing between apologies and cc list
            .Selection.Tables.Add(.Selection.Range, 1, 2)


            .Selection.ParagraphFormat.SpaceAfter = 0

            ' The apologies table uses the same 70/200-point column split as the other lists.
            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 70
                .Columns.Item(2).PreferredWidth = 200

                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5

                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorWhite
                End With
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorWhite
                End With

            End With


            ' Add the apologies
            If Not dtMeetingAttendees Is Nothing Then

                .Selection.Font.Bold = False
                strTempText = "Apologies:"
                blnAttendeesSet = False
                For Each drAttendees In dtMeetingAttendees.Rows
                    ' Anyone with an apology is listed here, whatever their absent or attended
                    ' flags say.
                    If drAttendees("mtgAttendeeApologyReceived").ToString = "1" Then
                        strStatusCode = (drAttendees("mtgAttendeeID")).ToString()
                        strStatus = CStr(GetReferenceText(strStatusCode, "mntPersonnel", False, 1))

                        .Selection.SelectRow()
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strTempText)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strStatus)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        strTempText = ""
                        blnAttendeesSet = True
                    End If
                Next

                If blnAttendeesSet = False Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False
                    .Selection.TypeText(strTempText)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.Font.Bold = False
                    .Selection.TypeText("")
                    .Selection.ParagraphFormat.SpaceAfter = 0
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                End If
            End If


            .Selection.MoveDown()
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("")
            .Selection.Tables.Add(.Selection.Range, 1, 2)

            ' minimize spacing between header information and cc list
            .Selection.ParagraphFormat.SpaceAfter = 0
            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 70
                .Columns.Item(2).PreferredWidth = 200

                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5

                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorWhite
                End With
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorWhite
                End With

            End With


            ' add the cc
            If Not dtMeetingAttendees Is Nothing Then

                .Selection.Font.Bold = False
                strTempText = "CC:"
                blnAttendeesSet = False
                For Each drAttendees In dtMeetingAttendees.Rows
                    ' CC lists people with neither an apology nor an absence whose copy flag is
                    ' "1"; attendance is not checked, so someone both attending and copied appears
                    ' under Atendees and under CC.
                    If drAttendees("mtgAttendeeApologyReceived").ToString <> "1" _
                      And drAttendees("mtgAttendeeAbsent").ToString <> "1" _
                      And drAttendees("mtgAttendeeCopy").ToString = "1" Then
                        strStatusCode = (drAttendees("mtgAttendeeID")).ToString()
                        strStatus = CStr(GetReferenceText(strStatusCode, "mntPersonnel", False, 1))

                        .Selection.SelectRow()
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strTempText)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strStatus)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        strTempText = ""
                        blnAttendeesSet = True
                    End If
                Next

                If blnAttendeesSet = False Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False
                    .Selection.TypeText(strTempText)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True
                End If
            End If

            ' Leaves the CC table before the purpose heading is typed.
            .Selection.MoveDown()
            .Selection.MoveDown()
            .Selection.TypeParagraph()
            ' Now add a section for the meeting purpose
            .Selection.Font.Name = "Arial"
            .Selection.Font.Size = 12
            .Selection.TypeText("Meeting Purpose")
            .Selection.TypeParagraph()

            .Selection.Font.Bold = False
            .Selection.Font.Size = 10
            .Selection.TypeText(txtSequencePurpose.Text)
            .Selection.TypeParagraph()

            ' Next, the actions arising
            .Selection.Font.Bold = True
            .Selection.Font.Size = 12
            .Selection.TypeText("Actions")
            .Selection.TypeParagraph()

            .Selection.Font.Bold = True
            .Selection.Font.Size = 10
            ' Five columns whose preferred widths add up to 490 points (50 + 245 + 60 + 60 + 75),
            ' the same total as the notes and next-meeting tables.
            .Selection.Tables.Add(.Selection.Range, 1, 5)


            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 50
                .Columns.Item(2).PreferredWidth = 245
                .Columns.Item(3).PreferredWidth = 60
                .Columns.Item(4).PreferredWidth = 60
                .Columns.Item(5).PreferredWidth = 75
                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 20
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderTop)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderRight)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .Color = Word.WdColor.wdColorGray25
                End With
            End With

            ' The first row becomes the grey header; each action row later sets shading back to
            ' white and bold off, so that header formatting does not carry into the rows that
            ' follow it.
            .Selection.SelectRow()

            ' insert a header row for the action table
            .Selection.Font.Bold = True
            .Selection.Shading.BackgroundPatternColor = Word.WdColor.wdColorGray15
            .Selection.TypeText("Ref.")
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Action")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            ' Owner, Status and Target Completion Date are centred one cell at a time, while Ref.
            ' and Action keep left alignment.
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Owner")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Status")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Target Completion Date")

            ' Actions are taken from the in-memory MeetingSequence collection in its own order;
            ' the query above supplies only the update text.
            For Each objMinutesAction In MeetingSequence.Actions

                Dim strActionStatus As String
                Dim dtTargetDate As Date
                Dim intOwner As Integer

                ' Ensure that we want to include this action
                blnIncludeAction = False
                ' The raw status code is kept for the inclusion test and later replaced by its
                ' display text.
                strActionStatus = objMinutesAction.ActionStatus
                If Val(txtMeetingCode.Tag) = 0 Then
                    blnIncludeAction = True
                Else
                    ' An action is listed when it belongs to the selected meeting or when its
                    ' status is anything other than "C". E.g. with meeting 9 selected, a "C"
                    ' action from meeting 7 is dropped, while a "C" action from meeting 9 and an
                    ' open action from meeting 7 are both listed.
                    If objMinutesAction.MeetingId = Val(txtMeetingCode.Tag) Then
                        blnIncludeAction = True
                    End If
                    If strActionStatus <> "C" Then
                        'Completed Actions just from selected meeting
                        blnIncludeAction = True
                    End If
                End If

                If blnIncludeAction Then

                    blnDocumentCreated = True

                    ' Insert the table, and populate it with each action
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.SelectRow()
                    .Selection.Shading.BackgroundPatternColor = Word.WdColor.wdColorWhite
                    .Selection.Font.Bold = False
                    .Selection.TypeText(objMinutesAction.ActionCode)
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    ' The action text and any updates all share this second cell.
                    .Selection.TypeText(objMinutesAction.ActionDetails)

                    ' Include any updates
                    If blnMoreUpdates Then
                        drUpdate = Nothing
                        ' Each included action scans every update row of the sequence, so the work
                        ' grows with actions times updates; the descending sort puts the newest
                        ' update first.
                        For Each drUpdate In dtActionUpdates.Rows
                            If objMinutesAction.ActionId = drUpdate("mtgActionId") Then
                                ' Each match adds a bold paragraph reading date, colon, then
                                ' details; a null update date makes CDate fail and sends control
                                ' to the handler.
                                strTempText = FormatDate(CDate(drUpdate("mtgActionUpdateDate")), FormatDateType.DisplayDate) & ": "
                                strTempText = strTempText & drUpdate("mtgActionUpdateDetails").ToString
                                .Selection.Font.Bold = True
                                .Selection.TypeParagraph()
                                .Selection.TypeText(strTempText)
                            End If
                        Next
                    End If

                    ' An owner of 0 leaves the Owner cell empty; any other id is shown as the
                    ' initials that GetPersonReportInitials returns.
                    intOwner = objMinutesAction.ActionOwner
                    strStatus = intOwner.ToString()
                    If Val(strStatus) <> 0 Then
                        strStatus = GetPersonReportInitials(strStatus, False)
                    Else
                        strStatus = ""
                    End If

                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(strStatus)
                    ' The status code is converted to its display text through the
                    ' mntMinutesStatus reference list.
                    strActionStatus = CStr(GetReferenceText(strActionStatus, "mntMinutesStatus", False, 0))
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(strActionStatus)

                    ' Do we have a target date ?
                    strTempText = ""
                    dtTargetDate = objMinutesAction.ActionTargetDate
                    ' The literal is midnight on the default date, the value of an unset Date, so
                    ' such actions get an empty target cell instead of a printed year-one date.
                    If dtTargetDate <> #12:00:00 AM# Then
                        strTempText = FormatDate(dtTargetDate, FormatDateType.DisplayDate)
                    End If

                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(strTempText)
                End If

                ' Applies grey horizontal rules between all rows of the action table on every pass
                ' of the loop; setting them once would give the same result.
                If blnDocumentCreated Then
                    With .Selection.Tables.Item(1)
                        .Borders(Word.WdBorderType.wdBorderHorizontal).LineStyle = Word.WdLineStyle.wdLineStyleSingle
                        .Borders(Word.WdBorderType.wdBorderHorizontal).LineWidth = Word.WdLineWidth.wdLineWidth025pt
                        .Borders(Word.WdBorderType.wdBorderHorizontal).Color = Word.WdColor.wdColorGray25

                    End With
                End If
            Next

            ' Leaves the action table before the Notes heading is typed.
            .Selection.MoveDown()
            .Selection.MoveDown()

            ' Now add a section for the notes
            .Selection.TypeParagraph()
            .Selection.Font.Bold = True
            .Selection.Font.Size = 12
            .Selection.TypeText("Notes")
            ' A single cell 490 points wide, matching the action table, holds the notes.
            .Selection.Tables.Add(.Selection.Range, 1, 1)

            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 490
                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 60
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderTop)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderRight)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
            End With

            .Selection.SelectRow()
            .Selection.Font.Size = 10
            .Selection.Font.Bold = False
            ' The notes box text fills the single cell; empty notes leave a bordered blank cell.
            .Selection.TypeText(txtMeetingNotes.Text)

            .Selection.MoveDown()
            .Selection.TypeParagraph()

            ' Now add a section for the details of the next meeting
            .Selection.Font.Size = 12
            .Selection.Font.Bold = True
            .Selection.TypeText("Details of Next Meeting")
            ' Three columns (170 + 160 + 160 = 490 points) with all outer and inner borders, so
            ' Date, Time and Venue appear as a blank form to fill in by hand.
            .Selection.Tables.Add(.Selection.Range, 1, 3)

            With .Selection.Tables.Item(1)
                .Columns.Item(1).PreferredWidth = 170
                .Columns.Item(2).PreferredWidth = 160
                .Columns.Item(3).PreferredWidth = 160

                .Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
                .Range.Cells.Height = 20
                With .Borders(Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderTop)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderRight)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Word.WdLineWidth.wdLineWidth025pt
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderHorizontal)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .Color = Word.WdColor.wdColorGray25
                End With
                With .Borders(Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Word.WdLineStyle.wdLineStyleSingle
                    .Color = Word.WdColor.wdColorGray25
                End With
            End With

            .Selection.SelectRow()
            .Selection.Font.Size = 10
            .Selection.Font.Bold = True
            .Selection.TypeText("Date:")
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Time:")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Venue:")

        End With

        Me.Refresh()

        ' We need to create a document, so set it up
        TempApp.ActiveWindow.ActivePane.View.Zoom.Percentage = 100
        ' Making Word visible hands over the document: from here the user owns it unsaved, and
        ' this method neither saves nor closes it.
        TempApp.Visible = True

        ' Only the local references are cleared; the visible Word window stays open for the user.
        doc = Nothing
        TempApp = Nothing

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub

ErrorHandler:
        MsgBox("An error has occurred creating the set of minutes document.", MsgBoxStyle.Critical, "WelleRio")
        ' An error before the window is made visible would leave the Word instance running and
        ' hidden, so it is closed here without saving. Releasing the references alone does not
        ' close it.
        On Error GoTo -1
        ' From here errors are ignored, so a failure while quitting Word cannot re-enter the
        ' handler; the GoTo -1 above first clears the active error so that this new setting takes
        ' effect.
        On Error Resume Next
        ' A visible instance means the document has already been handed to the user, so it is left
        ' open.
        If Not TempApp Is Nothing AndAlso Not TempApp.Visible Then
            TempApp.Quit(Word.WdSaveOptions.wdDoNotSaveChanges)
        End If
        doc = Nothing
        TempApp = Nothing
    End Sub

End Class
