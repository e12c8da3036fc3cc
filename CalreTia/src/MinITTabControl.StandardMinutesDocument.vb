' Builds a meeting-minutes document in Microsoft Word through Office interop, using the meeting
' sequence and meeting currently shown on the control. It reads action updates for the current
' sequence from the database, attendees from the attendee grid's bound table, and actions from
' MeetingSequence.Actions. All output goes through Word's single Selection. Each section's table
' is added at the selection, filled cell by cell with MoveRight, and left with MoveDown, so the
' order of these calls decides where every piece of text lands. The finished document is shown to
' the user unsaved, and any runtime error quits the Word instance started here.
Partial Public Class MinITTabControl
	Inherits System.Windows.Forms.UserControl

#Region "   MINUTES CODE"

#Region " GENERATE MINUTES DOCUMENTS "
    ''' <summary>
    ''' Writes the document top to bottom: the title block, the Attendees, Absent, Apologies and CC
    ''' tables, the meeting purpose, the actions table with dated updates, the notes box and an
    ''' empty next-meeting table. On Error GoTo covers the whole body, so a failed query, lookup,
    ''' cast or Word call jumps to ErrHandler instead of leaving a half-built document open.
    ''' </summary>
    Private Sub GenerateStandardMinutesDocument()
        'this function generates a Word document containing the required minutes
        On Error GoTo ErrHandler
        ' Stays False unless the update query returns at least one row. The per-action update scan
        ' below is skipped while it is False, so dtActionUpdates is only read after it has been
        ' assigned.
        Dim blnUpdatesFound As Boolean = False
        ' Reset for each action. It decides whether that action gets a row in the actions table.
        Dim blnActionAmended As Boolean
        Dim blnMinutesStarted As Boolean = True
        Dim dsActionUpdates As DataSet

        Dim dtActionUpdates As DataTable
        Dim dtAttendees As DataTable
        Dim objAction As MinutesAction
        Dim drAttendee As DataRow
        Dim objWordDoc As Microsoft.Office.Interop.Word.Document
        Dim objWordApp As Microsoft.Office.Interop.Word.Application
        Dim strTargetDate As String
        Dim dtTargetCompletionDate As Date
        Dim strSoFar As String
        Dim strKeep As String
        Dim strStatus As String
        Dim strOwner As String
        Dim intPersonnelID As Integer
        Dim blnBeingDisplayed As Boolean

        ' The four checks run in this order: sequence id, sequence title, selected meeting,
        ' meeting code. Each failure switches to the first tab and exits before Word is started,
        ' so there is nothing to clean up. Val gives 0 for empty or non-numeric text, so both ""
        ' and "abc" count as no sequence.
        If Val(SequenceId.Text) = 0 Then
            MsgBox("Please select a meeting sequence.", MsgBoxStyle.Exclamation, welleRioDataDefinitions.SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            Exit Sub
        End If
        If SequenceTitle.Text = "" Then
            MsgBox("Please enter a title for the meeting sequence.", MsgBoxStyle.Exclamation, welleRioDataDefinitions.SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            SequenceTitle.Focus()
            Exit Sub
        End If
        ' The selected meeting's id is held in MeetingCode.Tag, separate from the code text
        ' checked next. A zero or non-numeric Tag means no meeting has been picked.
        If Val(MeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting.", MsgBoxStyle.Exclamation, welleRioDataDefinitions.SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            MinutesList.Focus()
            Exit Sub
        End If
        If MeetingCode.Text = "" Then
            MsgBox("Please enter a code for the selected meeting.", MsgBoxStyle.Exclamation, welleRioDataDefinitions.SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            MinutesList.Focus()
            Exit Sub
        End If
        ' The wait cursor covers the query and the whole Word build. Both the normal path and the
        ' error handler set it back to Default.
        Cursor.Current = Cursors.WaitCursor

        ' Every update row for the sequence is loaded in one query, newest first. Update lines
        ' under each action therefore appear with the latest date at the top.
        ' mintCurrentSequenceId is concatenated directly into the statement.
        Dim strSql As String = "SELECT * FROM mtgMeetingActionUpdate" & _
         " WHERE mtgMeetingSequenceId = " & mintCurrentSequenceId & " ORDER BY mtgActionUpdateDate DESC"

        dsActionUpdates = New DataSet()
        ' The result is checked for a table and for rows before use. No table or an empty table
        ' leaves blnUpdatesFound False, and the actions are then written without update lines.
        GET_DATA_SET(dsActionUpdates, strSql, SelectionType.None)
        If dsActionUpdates.Tables.Count > 0 Then
            dtActionUpdates = dsActionUpdates.Tables(0)
            If dtActionUpdates.Rows.Count > 0 Then blnUpdatesFound = True
        End If

        'start a new WORD document
        objWordApp = New Microsoft.Office.Interop.Word.ApplicationClass()
        With objWordApp.Documents
            objWordDoc = .Add()
        End With

        With objWordDoc
            ' Margins are in points, so 56 is about 0.78 inch. The bottom margin keeps Word's
            ' default.
            .PageSetup.LeftMargin = 56.0!
            .PageSetup.TopMargin = 56.0!
            .PageSetup.RightMargin = 56.0!
        End With

        ' Formatting set on the Selection applies to text typed after it, so each font or
        ' paragraph change has to come before the TypeText it is meant to affect. The title is 18
        ' pt bold Arial, centred.
        With objWordApp
            .Selection.ParagraphFormat.LineSpacing = 10
            .Selection.ParagraphFormat.SpaceBefore = 0
            .Selection.ParagraphFormat.SpaceAfter = 4
            .Selection.Font.Name = "Arial"
            .Selection.Font.Bold = True
            .Selection.Font.Size = 18
            .Selection.ParagraphFormat.Alignment = _
                       Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Meeting Minutes")
            .Selection.TypeParagraph()
            .Selection.Font.Name = "Arial"
            .Selection.Font.Size = 12
            .Selection.TypeText(SequenceTitle.Text & " - " & MeetingCode.Text)
            .Selection.TypeParagraph()
            ' The date line is built from the meeting date plus a start and an end time. Each time
            ' comes from its actual picker when that picker is checked and from the expected
            ' picker otherwise. For example, with actual start checked and actual end unchecked,
            ' the range reads actual start "to" expected end.
            strTargetDate = FORMAT_DATE(MeetingDate.Value, DateFormatType.ddmmmyyyy) & " (" & FORMAT_DATE(IIf(MeetingActualStart.Checked, MeetingActualStart.Value, MeetingExpectedStart.Value), DateFormatType.time) & _
                               " to " & FORMAT_DATE(IIf(MeetingActualEnd.Checked, MeetingActualEnd.Value, MeetingExpectedEnd.Value), DateFormatType.time) & ") "
            .Selection.TypeText(strTargetDate)

            ' The wider spacing is set before the paragraph break so the location line gets it.
            .Selection.ParagraphFormat.LineSpacing = 13.8
            .Selection.TypeParagraph()
            .Selection.TypeText(MeetingActualLocation.Text)
            ' Set after the location is typed, so 10 pt applies to the attendee tables that
            ' follow, not to the location.
            .Selection.Font.Size = 10
            .Selection.ParagraphFormat.Alignment = _
                       Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphLeft

            ' CType throws if the grid's DataSource is not a DataTable, which sends control to
            ' ErrHandler. If it is Nothing, the four attendee sections below are skipped, but
            ' their empty tables are still created.
            dtAttendees = CType(MeetingAttendees.DataSource, DataTable)
            .Selection.TypeParagraph()
            .Selection.ParagraphFormat.Alignment = _
                       Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphLeft
            .Selection.ParagraphFormat.LineSpacing = 10

            ' 1 ROW, 2 COLUMNS
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 250.0!
                .Columns(2).PreferredWidth = 240.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderBottom)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorBlack
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderRight)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorBlack
                End With
            End With

            ' The row is selected and a paragraph is typed before the attendee table is inserted.
            ' This table receives no text.
            .Selection.SelectRow()
            .Selection.TypeParagraph()

            ' The attendee table is 70 + 200 points wide. The left and inner vertical borders are
            ' turned off and coloured white.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 70.0!
                .Columns(2).PreferredWidth = 200.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleNone
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleNone
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
            End With
            ' Each row whose mtgAttendeeAttended text is exactly "1" gets its own table row. The
            ' label goes into the first cell, but only for the first match, because strKeep is
            ' cleared afterwards. The name goes into the second cell. Comparison is on ToString,
            ' so DBNull ("") counts as not attended. Example: with A attended, B not and C
            ' attended, the rows read "Attendees: | A" and " | C".
            If Not dtAttendees Is Nothing Then
                .Selection.Font.Bold = False
                strKeep = "Attendees:"
                blnBeingDisplayed = False
                For Each drAttendee In dtAttendees.Rows
                    If drAttendee("mtgAttendeeAttended").ToString() = "1" Then
                        strSoFar = drAttendee("mtgAttendeeID").ToString
                        ' The attendee id is turned into display text by GET_REFERENCE_TEXT
                        ' against mntPersonnel with the arguments shown.
                        strSoFar = GET_REFERENCE_TEXT(strSoFar, "mntPersonnel", False, 1)
                        .Selection.SelectRow()
                        .Selection.Font.Bold = False  'False
                        .Selection.TypeText(strKeep)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True  'True
                        ' Moves from the label cell to the name cell. The MoveRight after the name
                        ' moves the selection on for the next matching attendee.
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False 'False
                        .Selection.Font.Size = 10
                        .Selection.TypeText(strSoFar)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        strKeep = ""
                        blnBeingDisplayed = True
                    End If
                Next
                ' With no matching attendee, the label is still written with an empty name cell,
                ' so the section always appears.
                If Not blnBeingDisplayed Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False  'False
                    .Selection.TypeText(strKeep)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True  'True
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                    .Selection.Font.Bold = False 'False
                    .Selection.TypeText("")
                    .Selection.ParagraphFormat.SpaceAfter = 0
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                End If
            End If

            ' Moves down out of the attendee rows and into the next cell before the paragraph
            ' break that separates this table from the Absent table.
            .Selection.MoveDown()
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.TypeText("")
            .Selection.TypeParagraph()

            ' The Absent table uses the same 70/200-point layout and hidden left and inner borders
            ' as the attendee table.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            .Selection.ParagraphFormat.SpaceAfter = 0
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 70.0!
                .Columns(2).PreferredWidth = 200.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleNone
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleNone
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
            End With
            If Not dtAttendees Is Nothing Then
                .Selection.Font.Bold = False
                strKeep = "Absent:"
                blnBeingDisplayed = False
                For Each drAttendee In dtAttendees.Rows
                    ' A row is listed as absent only when its absent flag is "1" and no apology is
                    ' recorded. Someone with both flags set appears under Apologies instead.
                    ' Example: absent "1" with apology "0" is listed here; absent "1" with apology
                    ' "1" is not.
                    If (Not (drAttendee("mtgAttendeeApologyReceived").ToString = "1")) And (drAttendee("mtgAttendeeAbsent").ToString() = "1") Then
                        strSoFar = drAttendee("mtgAttendeeID").ToString
                        strSoFar = GET_REFERENCE_TEXT(strSoFar, "mntPersonnel", False, 1)
                        .Selection.SelectRow()
                        .Selection.Font.Bold = False 'False
                        .Selection.TypeText(strKeep)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True  'True
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False 'False
                        .Selection.Font.Size = 10
                        .Selection.TypeText(strSoFar)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        strKeep = ""
                        blnBeingDisplayed = True
                    End If
                Next
                ' The empty-section fallback here writes only the label. It does not step into the
                ' name cell, unlike the Attendees and Apologies fallbacks.
                If Not blnBeingDisplayed Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False  'False
                    .Selection.TypeText(strKeep)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True  'True
                End If
            End If
            ' Two MoveDowns take the selection below the Absent table before the next table is
            ' added.
            .Selection.MoveDown()
            .Selection.MoveDown()
            ' This one-row table has a white left border and a black inner vertical border. It is
            ' filled only with an empty string and separates Absent from Apologies.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables(1)
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorBlack
                End With
            End With

            .Selection.SelectRow()
            .Selection.TypeText("")

            ' The Apologies table has the 70/200-point layout, and every border set here is white.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 70.0!
                .Columns(2).PreferredWidth = 200.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
            End With
            If Not dtAttendees Is Nothing Then
                .Selection.Font.Bold = False
                strKeep = "Apologies:"
                blnBeingDisplayed = False
                For Each drAttendee In dtAttendees.Rows
                    ' Apologies depend only on mtgAttendeeApologyReceived being "1", whatever the
                    ' attended or absent flags say.
                    If drAttendee("mtgAttendeeApologyReceived").ToString() = "1" Then
                        strSoFar = drAttendee("mtgAttendeeID").ToString
                        strSoFar = GET_REFERENCE_TEXT(strSoFar, "mntPersonnel", False, 1)
                        .Selection.SelectRow()
                        .Selection.Font.Bold = False  'False
                        .Selection.TypeText(strKeep)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True  'True
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False 'False
                        .Selection.Font.Size = 10
                        .Selection.TypeText(strSoFar)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        strKeep = ""
                        blnBeingDisplayed = True
                    End If
                Next
                ' The fallback mirrors the Attendees one: the label, an empty name cell, then a
                ' move on.
                If Not blnBeingDisplayed Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False  'False
                    .Selection.TypeText(strKeep)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True  'True
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                    .Selection.Font.Bold = False 'False
                    .Selection.TypeText("")
                    .Selection.ParagraphFormat.SpaceAfter = 0
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                End If
            End If
            ' The selection steps below the Apologies rows into the next cell, where an empty
            ' string is typed before the separator table.
            .Selection.MoveDown()
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.TypeText("")

            ' This separator table matches the one before Apologies and divides Apologies from CC.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables(1)
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorBlack
                End With
            End With

            .Selection.SelectRow()
            .Selection.TypeText("")

            ' The CC table has the same white-bordered 70/200-point layout as Apologies.
            .Selection.Tables.Add(.Selection.Range, 1, 2)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 70.0!
                .Columns(2).PreferredWidth = 200.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 5 'shrink to smallest value
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                End With
            End With
            If Not dtAttendees Is Nothing Then
                .Selection.Font.Bold = False
                strKeep = "CC:"
                blnBeingDisplayed = False
                For Each drAttendee In dtAttendees.Rows
                    ' A copy recipient is listed only when the copy flag is "1" and neither the
                    ' apology nor the absent flag is "1". Attendance is not checked, so an
                    ' attendee with copy "1" appears under both Attendees and CC. All three terms
                    ' use And, so every flag is read for every row.
                    If (Not (drAttendee("mtgAttendeeApologyReceived").ToString = "1")) And (Not (drAttendee("mtgAttendeeAbsent").ToString = "1")) And (drAttendee("mtgAttendeeCopy").ToString() = "1") Then
                        strSoFar = drAttendee("mtgAttendeeID").ToString
                        strSoFar = GET_REFERENCE_TEXT(strSoFar, "mntPersonnel", False, 1)
                        .Selection.SelectRow()
                        .Selection.Font.Bold = False 'False
                        .Selection.TypeText(strKeep)
                        .Selection.SelectCell()
                        .Selection.Font.Bold = True  'True
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False 'False
                        .Selection.Font.Size = 10
                        .Selection.TypeText(strSoFar)
                        .Selection.ParagraphFormat.SpaceAfter = 0
                        .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                        strKeep = ""
                        blnBeingDisplayed = True
                    End If
                Next
                If Not blnBeingDisplayed Then
                    .Selection.SelectRow()
                    .Selection.Font.Bold = False  'False
                    .Selection.TypeText(strKeep)
                    .Selection.SelectCell()
                    .Selection.Font.Bold = True  'True
                End If
            End If
            ' The selection leaves the CC table before the body formatting is restored.
            .Selection.MoveDown()
            .Selection.MoveDown()

            ' Resets paragraph spacing and size to the body values used for the rest of the
            ' document. The attendee tables had switched these to compact settings.
            .Selection.ParagraphFormat.LineSpacing = 13.8
            .Selection.ParagraphFormat.SpaceAfter = 4
            .Selection.ParagraphFormat.SpaceBefore = 0
            .Selection.Font.Size = 10
            .Selection.TypeParagraph()

            .Selection.Font.Name = "Arial"
            .Selection.Font.Size = 12
            .Selection.TypeText("Meeting Purpose")
            .Selection.TypeParagraph()
            .Selection.Font.Bold = False
            .Selection.Font.Size = 10
            ' The purpose text comes from the sequence's purpose field, typed as plain 10 pt.
            .Selection.TypeText(SequencePurpose.Text)
            .Selection.TypeParagraph()

            .Selection.Font.Bold = True
            .Selection.Font.Size = 12
            .Selection.TypeText("Actions")
            .Selection.TypeParagraph()
            .Selection.Font.Bold = True

            .Selection.Font.Size = 10
            ' The actions table has five columns whose widths (50 + 245 + 60 + 60 + 75) total 490
            ' points, the same width as the first table. The 1.5 pt grey borders on left, inner
            ' vertical and horizontal lines give it a grid.
            .Selection.Tables.Add(.Selection.Range, 1, 5)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 50.0!
                .Columns(2).PreferredWidth = 245.0!
                .Columns(3).PreferredWidth = 60.0!
                .Columns(4).PreferredWidth = 60.0!
                .Columns(5).PreferredWidth = 75.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 20
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderRight)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
            End With

            ' The header row is bold on 10% grey. The column order set here (Ref., Action, Owner,
            ' Status, Target Completion Date) is the order each action row is typed in below.
            .Selection.SelectRow()
            .Selection.Font.Bold = True
            .Selection.Shading.BackgroundPatternColor = Microsoft.Office.Interop.Word.WdColor.wdColorGray10
            .Selection.TypeText("Ref.")
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.TypeText("Action")
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.ParagraphFormat.Alignment = _
                       Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Owner")
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.ParagraphFormat.Alignment = _
                       Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Status")
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.ParagraphFormat.Alignment = _
                       Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphCenter
            .Selection.TypeText("Target Completion Date")

            ' With a meeting id in the Tag, an action is included if it belongs to this meeting or
            ' its status code is anything other than "C". Example: an earlier meeting's action
            ' with status "C" is left out. The same action with another status is kept, and this
            ' meeting's "C" action is kept. With no meeting id, every action is included.
            For Each objAction In MeetingSequence.Actions
                blnActionAmended = False
                strStatus = objAction.ActionStatus
                If Val(MeetingCode.Tag) = 0 Then
                    blnActionAmended = True
                Else
                    If objAction.MeetingId = Val(MeetingCode.Tag) Then
                        blnActionAmended = True
                    End If
                    If strStatus <> "C" Then
                        blnActionAmended = True
                    End If
                End If
                If blnActionAmended Then
                    blnMinutesStarted = True

                    ' The MoveRight out of the last cell filled (the header's date cell on the
                    ' first pass) is what positions the selection on a fresh row for this action.
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)

                    .Selection.SelectRow()
                    ' Each action row sets white shading and non-bold text explicitly, so it does
                    ' not carry over the grey, bold look of the header.
                    .Selection.Shading.BackgroundPatternColor = Microsoft.Office.Interop.Word.WdColor.wdColorWhite
                    .Selection.Font.Bold = False
                    .Selection.TypeText(objAction.ActionCode)
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                    .Selection.TypeText(objAction.ActionDetails)
                    ' Every update row whose mtgActionId matches the action is appended inside the
                    ' Action cell as a new bold paragraph reading "date: details", newest first.
                    ' Example: an action with two updates shows its details and then two dated
                    ' lines. The attendee row variable is reused to walk the update rows.
                    If blnUpdatesFound Then
                        drAttendee = Nothing  'just a ploy to signify the next row to the Foreach loop
                        For Each drAttendee In dtActionUpdates.Rows
                            If objAction.ActionId = drAttendee("mtgActionId") Then
                                strSoFar = FORMAT_DATE(drAttendee("mtgActionUpdateDate"), DateFormatType.ddmmmyyyy) & ": "
                                strSoFar = strSoFar & drAttendee("mtgActionUpdateDetails").ToString
                                .Selection.Font.Bold = True
                                .Selection.TypeParagraph()
                                .Selection.TypeText(strSoFar)
                            End If
                        Next
                    End If
                    With objAction
                        ' An owner id of 0 gives an empty Owner cell. Any other id is passed as
                        ' text to GET_PERSONAL_REPORT_INITIALS, whose result is typed.
                        intPersonnelID = .ActionOwner
                        strOwner = intPersonnelID.ToString
                        If Val(strOwner) <> 0 Then
                            strOwner = GET_PERSONAL_REPORT_INITIALS(strOwner, False)
                        Else : strOwner = ""
                        End If
                    End With
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                    .Selection.TypeText(strOwner)
                    ' The raw status code has already been used for the inclusion test above. Only
                    ' now is it swapped for its mntMinutesStatus display text.
                    strStatus = GET_REFERENCE_TEXT(strStatus, "mntMinutesStatus", False, 0)   'should be just C for complete
                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                    .Selection.TypeText(strStatus)

                    strTargetDate = ""
                    dtTargetCompletionDate = objAction.ActionTargetDate
                    ' The comparison literal is the default Date value (midnight of 1 January,
                    ' year 1), which marks an action with no target date. Such an action gets an
                    ' empty date cell rather than a formatted year-1 date.
                    If (DateTime.Compare(dtTargetCompletionDate, #12:00:00 AM#) <> 0) Then
                        strTargetDate = FORMAT_DATE(dtTargetCompletionDate, DateFormatType.ddmmmyyyy)
                    End If

                    .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
                    .Selection.TypeText(strTargetDate)
                End If
                ' The grey inner horizontal borders are reapplied on every pass to the table
                ' holding the selection, so rows added during the loop keep the grid lines.
                If blnMinutesStarted Then
                    objWordApp.Selection.Tables(1).Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal).LineStyle = _
                                       Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    objWordApp.Selection.Tables(1).Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal).Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25

                End If
            Next objAction


            ' Two MoveDowns leave the actions table before the Notes heading is typed.
            .Selection.MoveDown()
            .Selection.MoveDown()
            .Selection.TypeParagraph()
            .Selection.Font.Bold = True
            .Selection.Font.Size = 12
            .Selection.TypeText("Notes")


            ' The notes table is a single 490-point cell, 60 points high, with grey borders on
            ' every side, into which the meeting notes text is typed.
            .Selection.Tables.Add(.Selection.Range, 1, 1)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 490.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
                .Range.Cells.Height = 60
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderRight)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
            End With
            .Selection.SelectRow()
            .Selection.Font.Size = 10
            .Selection.Font.Bold = False
            .Selection.TypeText(MeetingNotes.Text)
            ' Leaves the notes cell before the next heading.
            .Selection.MoveDown()
            .Selection.TypeParagraph()
            .Selection.Font.Size = 12
            .Selection.Font.Bold = True
            .Selection.TypeText("Details of Next Meeting")

            ' The next-meeting table is 170 + 160 + 160 = 490 points, with cells centred
            ' vertically. The inner vertical border is set twice, the second time without a width.
            .Selection.Tables.Add(.Selection.Range, 1, 3)
            With .Selection.Tables(1)
                .Columns(1).PreferredWidth = 170.0!
                .Columns(2).PreferredWidth = 160.0!
                .Columns(3).PreferredWidth = 160.0!
                .Range.Cells.VerticalAlignment = Microsoft.Office.Interop.Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
                .Range.Cells.Height = 20
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderLeft)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderHorizontal)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderVertical)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
                With .Borders(Microsoft.Office.Interop.Word.WdBorderType.wdBorderRight)
                    .LineStyle = Microsoft.Office.Interop.Word.WdLineStyle.wdLineStyleSingle
                    .LineWidth = Microsoft.Office.Interop.Word.WdLineWidth.wdLineWidth150pt
                    .Color = Microsoft.Office.Interop.Word.WdColor.wdColorGray25
                End With
            End With
            ' Only the three labels are typed. No date, time or venue values are filled in.
            .Selection.SelectRow()
            .Selection.Font.Size = 10
            .Selection.Font.Bold = True
            .Selection.TypeText("Date:")
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.TypeText("Time:")
            .Selection.MoveRight(Microsoft.Office.Interop.Word.WdUnits.wdCell)
            .Selection.TypeText("Venue:")

        End With
        With objWordApp
            ' Me.Refresh repaints the control before Word takes focus. Word is then set to 100%
            ' zoom and made visible.
            Me.Refresh()
            .ActiveWindow.ActivePane.View.Zoom.Percentage = 100
            .Visible = True
        End With

        ' The references are released without quitting Word, so the unsaved document stays open
        ' for the user.
        objWordDoc = Nothing
        objWordApp = Nothing
        Cursor.Current = Cursors.Default 'Arrow


' Both the normal path and the error handler leave the method through this label.
Exit_Point:
        Exit Sub
' The handler shows a message, quits the Word instance started here without saving the partly
' built document, drops the references and restores the cursor.
ErrHandler:
        ' If the failure happens before Word is started, objWordApp is still Nothing, which is why
        ' the Quit call below is guarded.
        MsgBox("An error has occurred creating the set of minutes document.", MsgBoxStyle.Critical, welleRioDataDefinitions.SETTINGS.MsgCaption)
        objWordDoc = Nothing
        If Not objWordApp Is Nothing Then objWordApp.Quit(Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges)
        objWordApp = Nothing
        Cursor.Current = Cursors.Default 'Arrow
        GoTo Exit_Point
    End Sub


#End Region

#End Region
End Class
