' Orders ListView items through IComparer by the text of one column. Compare uses one of three
' modes chosen at construction: date ordering, ranking by the first letter of the cell, or numeric
' ordering with a text fallback. The date and rank modes briefly overwrite the cell text with a
' comparable value and then write the original text back, so the items are modified during each
' call. Descending order is applied last by flipping the sign of the result.
Imports System.Windows.Forms

Public Class ListViewItemComparer
    Implements IComparer
    ''' <summary>
    ''' Index into SubItems of the cell being compared; 0 is the item's own text.
    ''' </summary>
    Private mintcol As Integer
    ''' <summary>
    ''' Read only at the end of Compare, where Descending negates the result.
    ''' </summary>
    Private mintSortOrder As SortOrder = SortOrder.Ascending
    Private mbIgnoreCase As Boolean
    ''' <summary>
    ''' Checked before mintSpecialSort, so when set, date ordering takes priority over the other
    ''' modes.
    ''' </summary>
    Private mbDateSort As Boolean
    ''' <summary>
    ''' Any nonzero value selects a rank mode: 1 ranks G, A, R and 2 ranks L, M, H by first letter.
    ''' Zero means numeric or text ordering.
    ''' </summary>
    Private mintSpecialSort As Integer


    ''' <summary>
    ''' Defaults to the first column in ascending order, with case-sensitive text, and with date and
    ''' special modes off.
    ''' </summary>
    Public Sub New()
        mintcol = 0
        mintSortOrder = SortOrder.Ascending
        mbIgnoreCase = False
    End Sub

    ''' <summary>
    ''' DateSort and SpecialSort pick the compare mode, while IgnoreCase only affects the text
    ''' fallback.
    ''' </summary>
    Public Sub New(ByVal column As Integer, ByVal SortOrder As SortOrder, Optional ByVal DateSort As Boolean = False, Optional ByVal SpecialSort As Integer = 0, Optional ByVal IgnoreCase As Boolean = False)
        mintcol = column
        mintSortOrder = SortOrder
        mbIgnoreCase = IgnoreCase
        mbDateSort = DateSort
        mintSpecialSort = SpecialSort
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim vx As String
        Dim vy As String


        ' Stays -1 when no branch below assigns a result, as for a special sort value other than 1
        ' or 2.
        Dim returnVal As Integer = -1
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem


        ' CType throws if either argument is not a ListViewItem.
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)


        If mbDateSort Then


            ' An empty or non-date cell is saved in vx and temporarily set to the text of
            ' Date.MinValue, so it sorts before every real date. For example, "pending" against a
            ' valid date gives a negative result in ascending order.
            If listviewX.SubItems(mintcol).Text = "" Then
                vx = listviewX.SubItems(mintcol).Text
                listviewX.SubItems(mintcol).Text = CStr(Date.MinValue)
            ElseIf Not IsDate(listviewX.SubItems(mintcol).Text) Then
                vx = listviewX.SubItems(mintcol).Text
                listviewX.SubItems(mintcol).Text = CStr(Date.MinValue)
            End If


            If listviewY.SubItems(mintcol).Text = "" Then
                vy = listviewY.SubItems(mintcol).Text
                listviewY.SubItems(mintcol).Text = CStr(Date.MinValue)
            ElseIf Not IsDate(listviewY.SubItems(mintcol).Text) Then
                vy = listviewY.SubItems(mintcol).Text
                listviewY.SubItems(mintcol).Text = CStr(Date.MinValue)
            End If


            ' CDate parses both the real dates and the MinValue placeholder text with the current
            ' culture.
            returnVal = DateTime.Compare(CDate(listviewX.SubItems(mintcol).Text), CDate(listviewY.SubItems(mintcol).Text))


            ' Cells that now hold MinValue get their saved text back, so the list shows what it
            ' showed before.
            If DateTime.Compare(CDate(listviewX.SubItems(mintcol).Text), Date.MinValue) = 0 Then
                listviewX.SubItems(mintcol).Text = vx
            End If
            If DateTime.Compare(CDate(listviewY.SubItems(mintcol).Text), Date.MinValue) = 0 Then
                listviewY.SubItems(mintcol).Text = vy
            End If
        Else


            ' The integer is used as a Boolean here, so any nonzero value is True.
            If mintSpecialSort Then


                Select Case mintSpecialSort
                    Case 1


                        Dim tmpStatus As String
                        Dim intStatusX As String
                        Dim intStatusY As Object
                        Dim tmpStatusY As String


                        ' The cell is saved, replaced by a rank digit, compared as a decimal, then
                        ' restored. "Red" ranks 3 and "Green" ranks 1, so the result is 1 and Red
                        ' follows Green when ascending. Any other first letter ranks 0, ahead of
                        ' all three.
                        tmpStatus = listviewX.SubItems(mintcol).Text


                        intStatusX = "0"
                        If Left(tmpStatus, 1) = "G" Then
                            intStatusX = "1"
                        End If
                        If Left(tmpStatus, 1) = "A" Then
                            intStatusX = "2"
                        End If
                        If Left(tmpStatus, 1) = "R" Then
                            intStatusX = "3"
                        End If
                        listviewX.SubItems(mintcol).Text = intStatusX
                        tmpStatusY = listviewY.SubItems(mintcol).Text


                        intStatusY = "0"
                        If Left(tmpStatusY, 1) = "G" Then
                            intStatusY = "1"
                        End If
                        If Left(tmpStatusY, 1) = "A" Then
                            intStatusY = "2"
                        End If
                        If Left(tmpStatusY, 1) = "R" Then
                            intStatusY = "3"
                        End If
                        listviewY.SubItems(mintcol).Text = CStr(intStatusY)
                        returnVal = System.Decimal.Compare(CDec(listviewX.SubItems(mintcol).Text), CDec(listviewY.SubItems(mintcol).Text))
                        ' Writing the original texts back means that only the order changes, not
                        ' the displayed text.
                        listviewX.SubItems(mintcol).Text = tmpStatus
                        listviewY.SubItems(mintcol).Text = tmpStatusY
                    Case 2
                        Dim tmpStatus As String
                        Dim intStatusX As String
                        Dim intStatusY As Object
                        Dim tmpStatusY As String


                        ' Uses the same scheme as case 1, with L, M and H ranked 1 to 3.
                        tmpStatus = listviewX.SubItems(mintcol).Text
                        intStatusX = "0"
                        If Left(tmpStatus, 1) = "L" Then
                            intStatusX = "1"
                        End If
                        If Left(tmpStatus, 1) = "M" Then
                            intStatusX = "2"
                        End If
                        If Left(tmpStatus, 1) = "H" Then
                            intStatusX = "3"
                        End If
                        listviewX.SubItems(mintcol).Text = intStatusX
                        tmpStatusY = listviewY.SubItems(mintcol).Text
                        intStatusY = "0"
                        If Left(tmpStatusY, 1) = "L" Then
                            intStatusY = "1"
                        End If
                        If Left(tmpStatusY, 1) = "M" Then
                            intStatusY = "2"
                        End If
                        If Left(tmpStatusY, 1) = "H" Then
                            intStatusY = "3"
                        End If
                        listviewY.SubItems(mintcol).Text = CStr(intStatusY)
                        returnVal = System.Decimal.Compare(CDec(listviewX.SubItems(mintcol).Text), CDec(listviewY.SubItems(mintcol).Text))
                        listviewX.SubItems(mintcol).Text = tmpStatus
                        listviewY.SubItems(mintcol).Text = tmpStatusY
                    Case Else
                End Select
            Else


                ' The numeric path is taken only when both cells parse. "10" against "9" compares
                ' as 10 > 9, while "10" against "abc" falls to text comparison.
                If IsNumeric(listviewX.SubItems(mintcol).Text) And IsNumeric(listviewY.SubItems(mintcol).Text) Then
                    returnVal = System.Decimal.Compare(CDec(listviewX.SubItems(mintcol).Text), CDec(listviewY.SubItems(mintcol).Text))
                Else
                    ' The IgnoreCase option decides whether this text comparison is case-insensitive.
                    returnVal = [String].Compare(listviewX.SubItems(mintcol).Text, listviewY.SubItems(mintcol).Text, mbIgnoreCase)
                End If
            End If


        End If


        ' Negating reverses the order, and an equal pair stays at 0.
        If mintSortOrder = SortOrder.Descending Then
            returnVal *= -1
        End If


        Return returnVal
    End Function
End Class
