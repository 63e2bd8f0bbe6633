' Orders ListView rows by the text of one subitem column, read as a string, a decimal or a date
' according to the chosen data type, then keeps, negates or zeroes the result by sort order. The
' column, type and order are fixed when the instance is built, and Compare takes both rows as
' ListViewItem objects, so the comparer suits a ListView item sorter.
Imports System.Windows.Forms
Public Class SortingList
    Implements IComparer

    Public Enum DataTypeEnum
        [String]
        Number
        [Date]
    End Enum


    Private m_ColumnIndex As Integer
    Private m_DataType As DataTypeEnum
    Private m_SortOrder As SortOrder

    Public Sub New(ColumnIndex As Integer, DataType As DataTypeEnum, Optional SortOrder As SortOrder = SortOrder.Ascending)
        m_ColumnIndex = ColumnIndex
        m_DataType = DataType
        m_SortOrder = SortOrder
    End Sub

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        ' Both arguments must be ListViewItem objects with a subitem at m_ColumnIndex. These casts
        ' and lookups sit outside the Try, so a wrong type or a short row throws to the caller.
        Dim strX As String = CType(x, ListViewItem).SubItems(m_ColumnIndex).Text
        Dim strY As String = CType(y, ListViewItem).SubItems(m_ColumnIndex).Text
        Dim returnValue As Integer

        Try

            Select Case m_DataType
                Case DataTypeEnum.String
                    ' 文字列として比較する
                    returnValue = String.Compare(strX, strY)
                Case DataTypeEnum.Number
                    ' 数値として比較する
                    Dim numX As Decimal
                    ' Text that is not numeric counts as zero. Ascending, "abc" against "12"
                    ' compares 0 with 12, so the text cell sorts first, tied with any real 0.
                    If IsNumeric(strX) Then
                        numX = CType(strX, Decimal)
                    Else
                        numX = 0
                    End If

                    Dim numY As Decimal
                    If IsNumeric(strY) Then
                        numY = CType(strY, Decimal)
                    Else
                        numY = 0
                    End If

                    returnValue = Decimal.Compare(numX, numY)
                Case DataTypeEnum.Date
                    ' 日付として比較する
                    Dim dateX As Date
                    ' IsDate accepts many layouts, but ParseExact takes only this pattern, using
                    ' the current culture. A date in any other layout throws, the Catch swallows
                    ' it, and the function ends without a Return, giving 0, so the pair counts as
                    ' equal.
                    If Microsoft.VisualBasic.IsDate(strX) Then
                        dateX = Date.ParseExact(strX, "yyyy/MM/dd HH:mm:ss", Nothing)
                    Else
                        ' Text that is not a date becomes the OLE Automation base date, which is
                        ' earlier than ordinary dates, so ascending order puts such cells first.
                        dateX = Date.FromOADate(0)
                    End If

                    Dim dateY As Date
                    If Microsoft.VisualBasic.IsDate(strY) Then
                        dateY = Date.ParseExact(strY, "yyyy/MM/dd HH:mm:ss", Nothing)
                    Else
                        dateY = Date.FromOADate(0)
                    End If

                    returnValue = Date.Compare(dateX, dateY)
            End Select

            ' Descending negates the result, so 5 against 3 turns a positive value negative. Any
            ' other order, such as None, treats every pair as equal.
            If m_SortOrder = SortOrder.Ascending Then
                Return returnValue
            ElseIf m_SortOrder = SortOrder.Descending Then
                Return -1 * returnValue
            Else
                Return 0
            End If

        Catch ex As Exception

        End Try

        End Function
End Class
