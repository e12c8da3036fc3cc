''' <summary>
''' A DataGrid text column whose cells show their text wrapped over the cell's lines (the action
''' update details grid of MinITTabControl, and the main program's copy of it in frmMain).
''' </summary>
Public Class MultiLineColumn
    Inherits DataGridTextBoxColumn

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, _
                                  ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
        Dim objValue As Object = GetColumnValueAtRow(source, rowNum)
        Dim strText As String = NullText
        If Not objValue Is Nothing AndAlso Not IsDBNull(objValue) Then strText = objValue.ToString()
        Dim objFont As Font = Control.DefaultFont
        If Not DataGridTableStyle Is Nothing AndAlso Not DataGridTableStyle.DataGrid Is Nothing Then objFont = DataGridTableStyle.DataGrid.Font
        Dim objFormat As New StringFormat()
        If alignToRight Then objFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
        g.FillRectangle(backBrush, bounds)
        g.DrawString(strText, objFont, foreBrush, New RectangleF(bounds.X, bounds.Y + 2, bounds.Width, bounds.Height - 2), objFormat)
    End Sub
End Class

''' <summary>Format types of the host's FormatDate callback (0-8) named by MinITTabControl.</summary>
Friend Enum DateFormatType
    ddmmmyyyy = 4   ' "1st January 2020"
    time = 5        ' "9:30am"
End Enum

Friend Enum FORMAT_DATE_CONSTANTS
    strDTMaskTimeDisplay = 3    ' dd/MM/yyyy HH:00
End Enum

Friend Module FormatDateTypes
    ''' <summary>HH:mm:ss, the form TimeSpan.ToString gives, which the Outlook match compares with.</summary>
    Friend Const ShortTime As Integer = 8
End Module
