' Opens the reports form for a report number: reports 0 and 3 are produced at once and the form is
' discarded, while any other number leaves the form open.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    Private Sub MeetingsReporting(ByVal intCurrentReport As Integer)

        Dim frmWelleRioReports As New frmWelleRioReports

        frmWelleRioReports.CurrentReport = intCurrentReport
        If intCurrentReport = 0 Or intCurrentReport = 3 Then
            frmWelleRioReports.DisplayReport()
            ' Closed and disposed right after DisplayReport, so no instance is kept for these
            ' reports.
            frmWelleRioReports.Close()
            frmWelleRioReports.Dispose()
            frmWelleRioReports = Nothing
        Else
            ' Modeless, so this returns at once and the open form manages its own lifetime.
            frmWelleRioReports.Show()
        End If

    End Sub

    Private Sub cboSequenceFrequency_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSequenceFrequency.SelectedIndexChanged

    End Sub
#End Region

End Class
