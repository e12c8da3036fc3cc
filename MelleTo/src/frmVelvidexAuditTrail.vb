''' <summary>
''' Shows one day's audit-trail records in a list view, one item per record with columns for date,
''' time, table, user, action and details. The constructor sets the date picker to the current time.
''' After that, whenever the picker's value changes, or the user clicks Refresh, RetrieveAuditTrail
''' runs again for the picked day. That method builds a query for the day, runs it, turns each row
''' into a list item, and then selects and focuses the first item. OK and Cancel both just close the
''' form.
''' </summary>
Public Class frmVelvidexAuditTrail


	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()
        PopulateData()
    End Sub
    
   	
    Private Function PopulateData()

        dtpAuditDate.Value = Date.Now

    End Function

	Private Function RetrieveAuditTrail(ByVal datAuditDate As Date) As Boolean
		On Error GoTo Err_Handler

		Dim dstAuditTrail As DataSet
		Dim objAuditTrailItem As ListViewItem
		Dim datRow As DataRow
		Dim strAction As String
		Dim strAuditDate As String
		Dim strAuditTime As String
		Dim strAuditId As String
		Dim strAuditTable As String
		Dim strUser As String
		Dim strChangeType As String
		Dim strDetails As String
		Dim strSQLQuery As String

		dstAuditTrail = New DataSet

		lvwAuditTrail.Items.Clear()

		'get selected audit dta
		If mbAccessDatabase Then
			' The range includes the start and excludes the end, from the picked date up to one
			' day later. Each record on that day therefore matches exactly once, and a record at
			' midnight of the next day is left out.
			strSQLQuery = "SELECT * from mntAuditTrail" & " " & _
			 "WHERE  mntAuditDateTime >=  #" & _
			 FormatDate(datAuditDate, FormatDateType.DatabaseDate) & _
			 "# AND mntAuditDateTime <# " & _
			 FormatDate(DateAdd(DateInterval.Day, 1, datAuditDate), FormatDateType.DatabaseDate) & "#"
		Else
			' The sortable form (ISO 8601, 2012-05-11T00:00:00) is read as year, month, day whatever
			' the login's DATEFORMAT or the culture's date separator.
			strSQLQuery = "SELECT * from mntAuditTrail" & " " & _
			 "WHERE  mntAuditDateTime >=  '" & _
			 Format(datAuditDate, "s") & _
			 "' AND mntAuditDateTime <'" & _
			 Format(DateAdd(DateInterval.Day, 1, datAuditDate), "s") & "'"
		End If
		' Under the WelleRio module, only audit rows of item type MTG are listed.
		If aVelvidexModule = VelvidexModule.WelleRio Then
			strSQLQuery = strSQLQuery & " AND mntAuditItemType = 'MTG' "
		End If
		' Newest first, so item 0, which is selected below, is the most recent change.
		strSQLQuery = strSQLQuery & " ORDER BY mntAuditDateTime DESC"

		GetDataSet(dstAuditTrail, strSQLQuery)

		If Not dstAuditTrail Is Nothing Then
			If dstAuditTrail.Tables.Count > 0 Then

				For Each datRow In dstAuditTrail.Tables(0).Rows

					strAuditDate = datRow.Item("mntAuditDateTime").ToString
					strAuditDate = FormatDate(CDate(datRow.Item("mntAuditDateTime")), FormatDateType.DisplayDate)
					strAuditTime = FormatDate(CDate(datRow.Item("mntAuditDateTime")), 6)
					strAuditId = datRow.Item("mntAuditId").ToString
                    strAuditTable = datRow.Item("mntAuditTable").ToString
                    ' Drops the first three characters of the stored table name, so "mntPersonnel"
                    ' would display as "Personnel".
                    strAuditTable = Mid(strAuditTable, 4)
                    ' Shows the user as the text for that id looked up in mntPersonnel, not as the
                    ' raw id.
                    strUser = GetReferenceText(datRow.Item("mntAuditUserId").ToString, "mntPersonnel", False)
					strChangeType = datRow.Item("mntAuditAction").ToString
					strAction = ""
					' Action codes A, U and D map to New, Update and Delete. Any other code leaves
					' the Action column blank.
					Select Case strChangeType
						Case "A"
							strAction = "New"
						Case "U"
							strAction = "Update"
						Case "D"
							strAction = "Delete"
						Case Else
					End Select
					strDetails = datRow.Item("mntAuditDetails").ToString

					objAuditTrailItem = Nothing

					objAuditTrailItem = New ListViewItem(strAuditDate)
					objAuditTrailItem.UseItemStyleForSubItems = False
					' The audit id is not shown in any column and is kept only in the item's Tag.
					objAuditTrailItem.Tag = strAuditId
					objAuditTrailItem.SubItems.Add(strAuditTime)
					objAuditTrailItem.SubItems.Add(strAuditTable)
					objAuditTrailItem.SubItems.Add(strUser)
					objAuditTrailItem.SubItems.Add(strAction)
					objAuditTrailItem.SubItems.Add(strDetails)

					lvwAuditTrail.Items.Add(objAuditTrailItem)
				Next

			End If

		End If

		If lvwAuditTrail.Items.Count > 0 Then
			lvwAuditTrail.Items(0).Selected = True
			lvwAuditTrail.Items(0).EnsureVisible()
			lvwAuditTrail.Select()
		End If

		lvwAuditTrail.Focus()

		dstAuditTrail.Dispose()
		dstAuditTrail = Nothing

		RetrieveAuditTrail = True
    Exit Function

Err_Handler: 
		' On any error the list keeps whatever items were added before the failure, and the method
		' returns False.
		ExceptionHandler()
		Return (False)
	End Function

    Private Sub btnOKClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Me.Close()
	End Sub

    Private Sub btnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

    Private Sub btnRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
		RetrieveAuditTrail(CDate(FormatDate(dtpAuditDate.Value, FormatDateType.DatabaseDate)))
	End Sub

    Private Sub dtpAuditDateValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpAuditDate.ValueChanged
		RetrieveAuditTrail(CDate(FormatDate(dtpAuditDate.Value, FormatDateType.DatabaseDate)))
	End Sub
     
    Private Sub lvwAuditTrailColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwAuditTrail.ColumnClick

        Dim blnIsNumeric As Boolean
        Dim intSub As Integer = 0

        ' The first two columns, date and time, are passed as numeric to the shared sort routine.
        ' The other columns sort as text.
        If e.Column = 0 Or e.Column = 1 Then
            blnIsNumeric = True
        End If

        ColumnClick(lvwAuditTrail, e.Column, blnIsNumeric, intSub)

    End Sub

End Class
