Option Compare Text
Imports System.Collections.Generic

''' <summary>
''' Compares two ListViewItems by the text of one subitem. Every item must have a subitem at
''' _Column, or SubItems throws.
''' </summary>
Friend Class SortLV
    Implements IComparer

    Private _Column As Integer          'Column to Sort
    Private _Type As Integer            '0=String (Text); 1=Date; 2=Number
    Private _Order As Integer           'Order to Sort (This Column)

    'Constructors
    Public Sub New()
        _Column = 0
    End Sub

    Public Sub New(ByVal Column As Integer, ByVal Type As Integer, ByVal Order As Integer)
        _Column = Column
        _Type = Type
        _Order = Order
    End Sub

    ' Test the elements of a pair of items with a comparison method.
    ' Return -1 if ((ListViewInfoItem)x)[column] is less than the specified column of y.
    ' Return 0 if ((ListViewInfoItem)x)[column] is equal to the specified column of y.
    ' Return 1 if ((ListViewInfoItem)x)[column] is greater than the specified column of y.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim Cnf As Integer

        ' Option Compare Text makes the string comparisons below case-insensitive.
        Dim XX As Object = DirectCast(x, ListViewItem).SubItems(_Column).Text
        Dim YY As Object = DirectCast(y, ListViewItem).SubItems(_Column).Text

        If _Type = ExCB.DataType._Numeric Then 'Sort Numeric
            ' Text that is no number counts as the lowest value, so it sorts before every number.
            ' As numbers 9 sorts before 10; as text "10" sorts before "9".
            Try
                XX = If(IsNumeric(XX), CDbl(XX), Double.MinValue)
                YY = If(IsNumeric(YY), CDbl(YY), Double.MinValue)
            Catch
            End Try

        ElseIf _Type = ExCB.DataType._Date Then  'Sort Dates
            Try
                ' OLE dates are doubles that grow with time, so later dates compare greater. Text
                ' that is no date counts as the lowest value.
                XX = If(IsDate(XX), CDate(XX).ToOADate, Double.MinValue)
                YY = If(IsDate(YY), CDate(YY).ToOADate, Double.MinValue)
            Catch
                'DO NOTHING
            End Try

        End If

        ' Only 1 means ascending. Any other value sorts descending by swapping the signs.
        If _Order = 1 Then    'Ascendig)
            If XX < YY Then
                Cnf = -1
            ElseIf XX = YY Then
                Cnf = 0
            ElseIf XX > YY Then
                Cnf = 1
            End If

        Else                  'Descending
            If XX < YY Then
                Cnf = 1
            ElseIf XX = YY Then
                Cnf = 0
            ElseIf XX > YY Then
                Cnf = -1
            End If
        End If

        Return (Cnf)

    End Function

End Class
