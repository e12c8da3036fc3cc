' Builds a Word minutes document for the selected meeting by driving Word through its Selection
' object, typing into a chain of tables one cell at a time. After checking that a sequence, title,
' meeting and meeting code are set, it reads the sequence's action updates from the database. It
' then writes a page header and the metadata, attendance, apologies, prepared-by, distribution and
' next-meeting tables, and on a second page one row per selected action from
' MeetingSequence.Actions. Each table is created at the cursor and grows by moving right past its
' last cell, so the order of every TypeText and MoveRight call decides which cell gets which text.
' Word is left open and visible, and on any error it is quit without saving.
Imports System.Data.SqlClient
Imports System.Data

Imports Word = Microsoft.Office.Interop.Word
Imports System.IO

Partial Public Class MinITTabControl
    Inherits UserControl

    ''' <summary>
    ''' Any run-time error in the body jumps to DocError, which reports a failure and closes the
    ''' Word instance without saving, so a half-built document is never left behind.
    ''' </summary>
    Private Sub GenerateBraleVexMinutesDocument()

        ' Generate client-specific Minutes document
        On Error GoTo DocError

        ' Assigned only when the update query returns a table, and read later only when
        ' blnUpdatesExist is True, so the two must stay set together.
        Dim dstActions As DataTable
        Dim blnUpdatesExist As Boolean = False
        Dim strText As String

        ' Each failed check sends the user back to the first tab and stops before Word is started,
        ' so no document is created from incomplete input.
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

        ' The meeting's key is kept in the Tag of MeetingCode, and Val turns an empty or
        ' non-numeric Tag into 0, which counts as no meeting selected.
        If Val(Me.MeetingCode.Tag) = 0 Then
            MsgBox("Please select a meeting.", MsgBoxStyle.Exclamation, welleRioDataDefinitions.SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            Me.MinutesList.Focus()
            Exit Sub
        End If
        If MeetingCode.Text = "" Then
            MsgBox("Please enter a code for the selected meeting.", MsgBoxStyle.Exclamation, welleRioDataDefinitions.SETTINGS.MsgCaption)
            TabControl.SelectedIndex = 0
            Me.MinutesList.Focus()
            Exit Sub
        End If

        ' Shown while the query runs and Word builds the document, and reset both on success and
        ' in the error handler.
        Cursor.Current = Cursors.WaitCursor

        ' Check if meeting sequence updates exist
        Dim strSQL As String = "SELECT * FROM mtgMeetingActionUpdate WHERE mtgMeetingSequenceId = " & mintCurrentSequenceId & " ORDER BY mtgActionUpdateDate DESC"
        ' Rows are ordered newest first, so when they are copied into an action's cell later, the
        ' updates appear in that cell from latest to earliest.
        Dim dsActions As New DataSet()
        GET_DATA_SET(dsActions, strSQL, SelectionType.None)
        If dsActions.Tables.Count > 0 Then
            dstActions = dsActions.Tables(0)
            If dstActions.Rows.Count > 0 Then blnUpdatesExist = True
        End If

        ' Generate documents
        Dim WordApp As New Word.Application()
        ' Get a reference to the collection of Word documents.
        Dim allDocs As Word.Documents = WordApp.Documents
        ' Create a new Word document.
        Dim WordDoc As Word.Document = allDocs.Add
        ' Define some page setup.
        WordDoc.PageSetup.LeftMargin = 56
        ' Margins are in points, which gives roughly 2 cm on three sides and slightly less on the
        ' right.
        WordDoc.PageSetup.TopMargin = 56
        WordDoc.PageSetup.RightMargin = 50
        WordDoc.PageSetup.BottomMargin = 56
        ' Use the WordApp object to add content to the Word document... 
        With WordApp
            ' Set before the cursor moves into the header so the header table uses Arial; it is
            ' set again after returning to the main document.
            .Selection.Font.Name = "Arial"
            ' Add a table to the page header (insert a logo)
            .ActiveDocument.ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekCurrentPageHeader
            ' A one-row, two-column header table: the left cell gets the bold 18-point title and
            ' the right cell gets the logo aligned right.
            .Selection.Tables.Add(.Selection.Range, 1, 2)

            Dim objTable As Word.Table = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 200
            objTable.Columns(2).PreferredWidth = 300
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 60
            ' Every table below is configured through objTable and then released, and the next
            ' table is fetched again as Selection.Tables(1) at the new cursor position.
            objTable = Nothing

            ' Selecting the whole row first makes the bold 18-point font apply to both header
            ' cells; SelectCell then narrows the selection back to the first cell before text is
            ' typed.
            .Selection.SelectRow()
            .Selection.Font.Bold = True
            .Selection.Font.Size = 18
            .Selection.SelectCell()
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
            .Selection.TypeText("Meeting Minutes")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.SelectCell()
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphRight
            ' The logo is optional: if the file is absent the right cell stays empty. AddPicture
            ' is called with linking off and saving on, so the picture is embedded in the
            ' document.
            If File.Exists(mstrApplicationPath & "Templates\WelleRioReportLogo.bmp") Then
                .Selection.InlineShapes.AddPicture(mstrApplicationPath & "Templates\WelleRioReportLogo.bmp", False, True)
            End If

            ' Going back to the main body before typing, because otherwise the following tables
            ' would be added to the page header.
            .ActiveWindow.ActivePane.View.SeekView = Word.WdSeekView.wdSeekMainDocument
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()
            .Selection.Font.Name = "Arial"
            .Selection.ParagraphFormat.Alignment = Word.WdParagraphAlignment.wdAlignParagraphLeft
            .Selection.Font.Size = 10

            ' Add a table to hold the metadata for the meeting
            .Selection.Tables.Add(.Selection.Range, 1, 2)

            ' A two-column label and value table; later rows are created as the cursor moves right
            ' from the last cell.
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 100
            objTable.Columns(2).PreferredWidth = 400
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            .Selection.SelectRow()
            .Selection.Font.Bold = True
            Dim strType As String = ""
            ' The selection type sets both the label and the function used to look up the
            ' reference code. "INI" uses the project code lookup, and any unlisted type prints
            ' "n/a".
            Select Case mstrCurrentSelectionType
                Case "ORG" : .Selection.TypeText("Org. Level Ref.") : strType = GET_ORGANISATION_CODE(Me.SelectionId.Text)
                Case "PRG", "SPG" : .Selection.TypeText("Programme Ref.") : strType = GET_PROGRAMME_CODE(Me.SelectionId.Text)
                Case "PRJ", "SPJ" : .Selection.TypeText("Project Ref.") : strType = GET_PROJECT_CODE(Me.SelectionId.Text)
                Case "INI" : .Selection.TypeText("Initiative Ref.") : strType = GET_PROJECT_CODE(Me.SelectionId.Text)
                Case Else : .Selection.TypeText("Ref.") : strType = "n/a"
            End Select
            ' The label is typed into the first cell of the row, then the cursor moves right to
            ' the value cell, so the rows read Ref, Name, Meeting No., Date, Venue.
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText(strType)
            .Selection.MoveRight(Word.WdUnits.wdCell)
            Select Case mstrCurrentSelectionType
                Case "ORG"
                    .Selection.TypeText("Org. Level Name")
                Case "PRG", "SPG"
                    .Selection.TypeText("Programme Name")
                Case "PRJ", "SPJ"
                    .Selection.TypeText("Project Name")
                Case "INI"
                    .Selection.TypeText("Initiative Name")
                Case Else
                    .Selection.TypeText("Name")
            End Select
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText(Me.SequenceLevelName.Text)
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Meeting No.")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText(Me.SequenceTitle.Text & " - " & MeetingCode.Text)
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Date")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText(FORMAT_DATE(Me.MeetingDate.Value, DateFormatType.ddmmmyyyy))
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Venue")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText(MeetingActualLocation.Text)
            ' Moving down from the last cell takes the cursor below the table, so the paragraph
            ' and the next table start after it and not inside its last cell.
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

            ' Add a table to hold the attendance details
            .Selection.Tables.Add(.Selection.Range, 1, 5)

            ' Five columns hold a label column and then two name and initials pairs, so each row
            ' lists up to two people.
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 100
            objTable.Columns(2).PreferredWidth = 140
            objTable.Columns(3).PreferredWidth = 60
            objTable.Columns(4).PreferredWidth = 140
            objTable.Columns(5).PreferredWidth = 60
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            .Selection.Font.Bold = True
            .Selection.SelectRow()
            .Selection.TypeText("Present")
            .Selection.SelectCell()
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Name")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("(Initials)")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Name")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("(Initials)")

            ' Add extra 'attendance' cells
            Dim dtsAttendees As DataTable = MeetingAttendees.DataSource
            ' n counts the people written so far. Its parity decides whether the cursor must skip
            ' the blank label column at the start of a new row.
            Dim n As Integer = 0
            Dim i As Integer
            Dim objRow As DataRow
            If Not dtsAttendees Is Nothing Then
                For Each objRow In dtsAttendees.Rows
                    ' Only attendees whose attended flag reads "1" are listed here; the apologies
                    ' and distribution tables below filter on other flags.
                    If objRow("mtgAttendeeAttended").ToString = "1" Then
                        ' Moving right from the last cell adds a new row. For example, the first
                        ' attendee (n = 0) lands on column 1, which is left blank, then fills
                        ' columns 2 and 3, and the second (n = 1) fills columns 4 and 5.
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        .Selection.Font.Bold = False
                        If n Mod 2 = 0 Then
                            .Selection.TypeText("")
                            .Selection.MoveRight(Word.WdUnits.wdCell)
                        End If
                        strText = objRow("mtgAttendeeID").ToString
                        strText = GET_REFERENCE_TEXT(strText, "mntPersonnel", False, 1)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strText)
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        strText = objRow("mtgAttendeeID").ToString
                        ' The same attendee ID gives both the name, looked up in mntPersonnel, and
                        ' the initials shown in the next cell.
                        strText = GET_PERSONAL_REPORT_INITIALS(strText, True)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strText)
                        n = n + 1
                    End If
                Next
            End If
            ' Padding: each pass moves two cells, adding rows as needed, so at most ten two-cell
            ' moves are made. For example, 4 attendees add 6 passes (12 cells) of blank space for
            ' handwritten names.
            If n < 10 Then
                For i = 1 To (10 - n)
                    .Selection.TypeText("")
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText("")
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                Next
            End If

            ' Add a table to hold the apologies
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

            .Selection.Tables.Add(.Selection.Range, 1, 5)
            ' This table has the same five-column layout as the attendance table, but it lists
            ' people whose apology was received.
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 100
            objTable.Columns(2).PreferredWidth = 140
            objTable.Columns(3).PreferredWidth = 60
            objTable.Columns(4).PreferredWidth = 140
            objTable.Columns(5).PreferredWidth = 60
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            .Selection.Font.Bold = True
            .Selection.SelectRow()
            .Selection.TypeText("Apologies")
            .Selection.SelectCell()
            .Selection.MoveRight(Word.WdUnits.wdCell)

            ' Unlike the attendance loop, the cursor here is already in column 2 after the header,
            ' and every entry ends by moving right.
            objRow = Nothing
            n = 0
            If Not dtsAttendees Is Nothing Then
                For Each objRow In dtsAttendees.Rows
                    If objRow("mtgAttendeeApologyReceived").ToString = "1" Then
                        .Selection.Font.Bold = False
                        ' The n <> 0 test stops the first entry from skipping a column. For
                        ' example, n = 0 fills columns 2 and 3, n = 1 fills columns 4 and 5 and
                        ' wraps to a new row, and n = 2 skips that row's column 1.
                        If n Mod 2 = 0 And n <> 0 Then
                            .Selection.TypeText("")
                            .Selection.MoveRight(Word.WdUnits.wdCell)
                        End If
                        strText = objRow("mtgAttendeeID").ToString
                        strText = GET_REFERENCE_TEXT(strText, "mntPersonnel", False, 1)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strText)
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        strText = objRow("mtgAttendeeID").ToString
                        strText = GET_PERSONAL_REPORT_INITIALS(strText, True)
                        .Selection.Font.Bold = False
                        .Selection.TypeText(strText)
                        .Selection.MoveRight(Word.WdUnits.wdCell)
                        n = n + 1
                    End If
                Next
            End If
            ' The table is padded with blank cell pairs to make room for six entries, as in the
            ' attendance table.
            If n < 6 Then
                For i = 1 To (6 - n)
                    .Selection.TypeText("")
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText("")
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                Next
            End If

            ' Add a table to hold the 'Prepared by' details
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

            .Selection.Tables.Add(.Selection.Range, 1, 2)
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 100
            objTable.Columns(2).PreferredWidth = 400
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            .Selection.SelectRow()
            .Selection.Font.Bold = True
            .Selection.TypeText("Prepared by")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.SelectCell()
            .Selection.Font.Bold = False
            ' A creator value of "0" means none was chosen, so the current user's ID is used
            ' instead. User ID 1 is replaced by empty text before the name lookup.
            strText = MeetingMinutesCreatedBy.SelectedValue.ToString
            If strText = "0" Then
                ' Use current user if possible
                Dim objUser As User = GET_USER()
                strText = objUser.UserID.ToString
                If strText = "1" Then strText = ""
            End If
            strText = GET_REFERENCE_TEXT(strText, "mntPersonnel", False, 1)
            .Selection.TypeText(strText)

            ' Add a table to hold the distribution
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

            ' Three columns: the label column and then two name columns per row. The header row
            ' ends with an empty third cell, after which the cursor wraps to a new row.
            .Selection.Tables.Add(.Selection.Range, 1, 3)
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 100
            objTable.Columns(2).PreferredWidth = 200
            objTable.Columns(3).PreferredWidth = 200
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            .Selection.SelectRow()
            .Selection.Font.Bold = True
            .Selection.TypeText("Distribution")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.SelectCell()
            .Selection.Font.Bold = False
            .Selection.TypeText("All above plus:")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("")
            .Selection.MoveRight(Word.WdUnits.wdCell)

            objRow = Nothing
            n = 0
            If Not dtsAttendees Is Nothing Then
                For Each objRow In dtsAttendees.Rows
                    ' A copy recipient is listed if they did not attend or sent an apology, and
                    ' the copy flag must also be "1". Those who attended without an apology are
                    ' covered by "All above".
                    If objRow("mtgAttendeeAttended").ToString <> "1" Or objRow("mtgAttendeeApologyReceived").ToString = "1" Then
                        If objRow("mtgAttendeeCopy").ToString = "1" Then
                            ' With three columns, an even n starts a fresh row, so column 1 is
                            ' skipped. For example, n = 0 goes in column 2 and n = 1 goes in
                            ' column 3, after which the cursor wraps.
                            If n Mod 2 = 0 Then
                                .Selection.TypeText("")
                                .Selection.MoveRight(Word.WdUnits.wdCell)
                            End If
                            .Selection.Font.Bold = False
                            strText = objRow("mtgAttendeeID").ToString
                            strText = GET_REFERENCE_TEXT(strText, "mntPersonnel", False, 1)
                            .Selection.Font.Bold = False
                            .Selection.TypeText(strText)
                            .Selection.MoveRight(Word.WdUnits.wdCell)
                            n = n + 1
                        End If
                    End If
                Next
            End If
            ' Each padding pass advances one cell, because distribution entries take a single name
            ' cell.
            If n < 6 Then
                For i = 1 To (6 - n)
                    .Selection.TypeText("")
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                Next
            End If

            ' Create a table to hold the 'Next Meeting' date and venue
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

            .Selection.Tables.Add(.Selection.Range, 1, 3)
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 100
            objTable.Columns(2).PreferredWidth = 200
            objTable.Columns(3).PreferredWidth = 200
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalCenter
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            ' The row holds the label, then "Date:" and "Venue:" cells, which are left for filling
            ' in by hand.
            .Selection.SelectRow()
            .Selection.Font.Bold = True
            .Selection.TypeText("Next Meeting")
            .Selection.SelectCell()

            .Selection.Font.Bold = True
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Date:")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.TypeText("Venue:")

            ' Start a new page
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

            ' The action list starts on its own page, after the cover tables.
            .Selection.InsertBreak(Word.WdBreakType.wdPageBreak)

            .Selection.TypeParagraph()
            ' Two points of space before the paragraph that holds the action table.
            .Selection.ParagraphFormat.SpaceBefore = 2

            ' Create a table for the meeting action updates
            .Selection.Tables.Add(.Selection.Range, 1, 5)
            ' Column widths in points: reference, a wide action column that also holds the
            ' updates, then owner, status and target date.
            objTable = .Selection.Tables(1)
            objTable.Columns(1).PreferredWidth = 50
            objTable.Columns(2).PreferredWidth = 275
            objTable.Columns(3).PreferredWidth = 55
            objTable.Columns(4).PreferredWidth = 55
            objTable.Columns(5).PreferredWidth = 65
            objTable.Range.Cells.VerticalAlignment = Word.WdCellVerticalAlignment.wdCellAlignVerticalTop
            objTable.Range.Cells.Height = 25
            objTable = Nothing

            .Selection.SelectRow()
            .Selection.Font.Bold = True
            .Selection.TypeText("Ref.")

            ' The header row is left selected and bold; each action row below starts by moving
            ' right from the last header or previous cell, which appends a new row.
            .Selection.SelectCell()
            .Selection.Font.Bold = True
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Action")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Owner")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Status")
            .Selection.MoveRight(Word.WdUnits.wdCell)
            .Selection.TypeText("Target")

        End With

        ' Add the actions and updates
        Dim objAction As MinutesAction
        Dim datTargetDate As Date
        Dim blnActionSelected As Boolean
        Dim strStatus As String, strOwner As String, strTarget As String
        For Each objAction In Me.MeetingSequence.Actions
            blnActionSelected = False
            strStatus = objAction.ActionStatus

            ' With no meeting key every action is listed. Otherwise an action is listed if it
            ' belongs to this meeting or if its raw status code is not "C".
            If Val(Me.MeetingCode.Tag) = 0 Then
                ' Select all actions
                blnActionSelected = True
            Else
                If objAction.MeetingId = Val(Me.MeetingCode.Tag) Then blnActionSelected = True
                If strStatus <> "C" Then blnActionSelected = True
            End If

            If blnActionSelected = True Then
                With WordApp
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.SelectRow()
                    ' The row is selected before bolding is turned off, so the header's bold does
                    ' not carry over into the data row.
                    .Selection.Font.Bold = False
                    .Selection.TypeText(objAction.ActionCode)
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(objAction.ActionDetails)

                    ' Each matching update is added as a new paragraph in the action cell,
                    ' formatted as "date: details". It relies on dstActions, which was set when
                    ' the update flag was raised.
                    If blnUpdatesExist = True Then
                        ' Check whether action updates exist
                        Dim objRow As DataRow = Nothing
                        For Each objRow In dstActions.Rows
                            If objAction.ActionId = objRow("mtgActionId") Then
                                strText = FORMAT_DATE(objRow("mtgActionUpdateDate"), 0) & ": "
                                strText = strText & objRow("mtgActionUpdateDetails").ToString
                                .Selection.TypeParagraph()
                                .Selection.TypeText(strText)
                            End If
                        Next
                    End If

                    strOwner = objAction.ActionOwner.ToString
                    ' Val treats an empty or non-numeric owner as 0, which leaves the owner cell
                    ' blank instead of looking up initials.
                    If Val(strOwner) <> 0 Then
                        strOwner = GET_PERSONAL_REPORT_INITIALS(strOwner, False)
                    Else
                        strOwner = ""
                    End If
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(strOwner)
                    ' The status code is turned into display text only after it has been used for
                    ' the selection test above, which compares the raw code.
                    strStatus = GET_REFERENCE_TEXT(strStatus, "mntMinutesStatus", False, 0)
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(strStatus)
                    strTarget = ""
                    datTargetDate = objAction.ActionTargetDate
                    ' An unset target date equals the default Date value, so the target cell stays
                    ' empty.
                    If datTargetDate <> Nothing Then
                        strTarget = FORMAT_DATE(datTargetDate, 0)
                    End If
                    .Selection.MoveRight(Word.WdUnits.wdCell)
                    .Selection.TypeText(strTarget)
                End With
            End If
        Next
        With WordApp
            ' Moving down leaves the action table, and the trailing paragraph keeps the document
            ' ending outside the table.
            .Selection.MoveDown(Word.WdUnits.wdLine)
            .Selection.TypeParagraph()

        End With

        ' Display the documents...
        ' Set the zoom to 100%.
        Me.Refresh()
        ' Zoom and visibility are set only after all content is written, so the user sees the
        ' finished document.
        WordApp.ActiveWindow.ActivePane.View.Zoom.Percentage = 100
        WordApp.Visible = True ' Do not quit the application.

        ' The references are released without calling Quit, so the user keeps the Word window and
        ' the unsaved document.
        WordDoc = Nothing
        WordApp = Nothing

        Cursor.Current = Cursors.Default

        Exit Sub

' Any error raised while building the document ends here after the user sees a message.
DocError:
        ' Do anything needed to recover from this error.
        MsgBox("An error has occurred creating the set of minutes document.", MsgBoxStyle.Critical, welleRioDataDefinitions.SETTINGS.MsgCaption)
        WordDoc = Nothing
        ' Checking for Nothing covers an error raised before Word was created; otherwise Word is
        ' closed and the unsaved document is discarded.
        If Not WordApp Is Nothing Then WordApp.Quit(Word.WdSaveOptions.wdDoNotSaveChanges)
        WordApp = Nothing
        ' Restores the normal cursor on the error path, matching the reset at the end of the
        ' success path.
        Cursor.Current = Cursors.Default

    End Sub

End Class
