Public Class frmInputBox
    '--------------------------------------------------------------------------------------------------
    '   Name:           frmInputBox
    '
    '   Description:    Provides a Windows form object which allows the user to enter text into a
    '                   a text box.
    '
    '   Purpose:        Provides a generic form of input field to save the need for each input field
    '                   to be coded within a screen.
    '
    '   Inputs:
    '
    '   Returns:        N/A
    '
    '--------------------------------------------------------------------------------------------------
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Starts False, so closing the form any way but OK reads as no update.
    ''' </summary>
    Private mbUpdateField As Boolean


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Callers read this after the dialog closes to learn whether OK was pressed.
    ''' </summary>
    Public Property UpdateField() As Boolean
        Get
            Return mbUpdateField
        End Get
        Set(ByVal Value As Boolean)
            mbUpdateField = Value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        mbUpdateField = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The form closes through btnCancel's DialogResult of Cancel, not an explicit Close.
        mbUpdateField = False
    End Sub
End Class
