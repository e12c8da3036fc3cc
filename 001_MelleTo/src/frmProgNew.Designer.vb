Partial Class frmProgNew
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents txtParentID As System.Windows.Forms.TextBox
    Friend WithEvents grpNew1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlNew1 As System.Windows.Forms.Panel
    Friend WithEvents lblControlParent As System.Windows.Forms.Label
    Friend WithEvents btnOrganisationFind As System.Windows.Forms.Button
    Friend WithEvents lblForm10 As System.Windows.Forms.Label
    Friend WithEvents txtProgCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCaptionRegularText As System.Windows.Forms.Label
    Friend WithEvents lblCaptionBoldText As System.Windows.Forms.Label
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblForm1 As System.Windows.Forms.Label
    Friend WithEvents txtParentName As System.Windows.Forms.TextBox
    Friend WithEvents txtProgName As System.Windows.Forms.TextBox
#End Region
End Class
