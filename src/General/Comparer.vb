' Orders ListView items by the text of one subitem column, compared as string, decimal or date,
' ascending or descending. A caller sets the column, order and type either through the properties
' or through a Sorter overload, which returns the same instance, and the list sorting then calls
' Compare through the IComparer interface. Column, order and type are shared instance state, so
' changing them affects every later comparison.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace General
Public Class Comparer : Implements IComparer

    Public Enum SortOrder
        Ascending = 0
        Descending = -1
    End Enum
    Public Enum SortType
        ByString
        ByDecimal
        ByDateTime
    End Enum

    Private m_intCol As Integer = 0
    Private m_enmSort As SortOrder = SortOrder.Ascending
    Private m_SortType As SortType = SortType.ByString

    Public Property Col() As Integer
        Set(ByVal value As Integer)
            m_intCol = value
        End Set
        Get
            Return m_intCol
        End Get
    End Property

    Public Property ColType() As SortType
        Set(ByVal value As SortType)
            m_SortType = value
        End Set
        Get
            Return m_SortType
        End Get
    End Property

    ''' <summary>
    ''' Reading gives the stored order only when the index equals the current column, and Descending
    ''' for any other column; setting ignores the index and changes the order every comparison uses.
    ''' </summary>
    Default Public Property SortKind(ByVal col As Integer) As SortOrder
        Set(ByVal value As SortOrder)
            m_enmSort = value
        End Set
        Get
            If col = m_intCol Then
                Return m_enmSort
            Else
                Return SortOrder.Descending
            End If
        End Get
    End Property

    ''' <summary>
    ''' Descending is handled by swapping the arguments rather than negating the result: for strings
    ''' "a" and "b", ascending returns a negative value so "a" comes first, while descending
    ''' compares "b" with "a" and returns a positive value.
    ''' </summary>
    Protected Function Compare(ByVal x As Object, ByVal y As Object) As Integer
        ' If either item lacks the column, this comparison falls back to column 0; Col is kept.
        Dim col As Integer = m_intCol
        If CType(x, ListViewItem).SubItems.Count > m_intCol And CType(y, ListViewItem).SubItems.Count > m_intCol Then
        Else
            col = 0
        End If
        If m_SortType = SortType.ByDecimal Then
            If m_enmSort = SortOrder.Ascending Then
                Return Decimal.Compare(CType(CType(x, ListViewItem).SubItems(col).Text, Decimal), _
                CType(CType(y, ListViewItem).SubItems(col).Text, Decimal))
            Else
                Return Decimal.Compare(CType(CType(y, ListViewItem).SubItems(col).Text, Decimal), _
                CType(CType(x, ListViewItem).SubItems(col).Text, Decimal))
            End If
        ElseIf m_SortType = SortType.ByDateTime Then
            If m_enmSort = SortOrder.Ascending Then
                Return Date.Compare(CType(CType(x, ListViewItem).SubItems(col).Text, Date), _
                CType(CType(y, ListViewItem).SubItems(col).Text, Date))
            Else
                Return Date.Compare(CType(CType(y, ListViewItem).SubItems(col).Text, Date), _
                CType(CType(x, ListViewItem).SubItems(col).Text, Date))
            End If
        Else
            If m_enmSort = SortOrder.Ascending Then
                Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, _
                CType(y, ListViewItem).SubItems(col).Text)
            Else
                Return String.Compare(CType(y, ListViewItem).SubItems(col).Text, _
                CType(x, ListViewItem).SubItems(col).Text)
            End If
        End If
    End Function

    Private Function IComparer_Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return Compare(x, y)
    End Function

    ''' <summary>
    ''' Resets the comparison type to ByString, so a string sort follows even if an earlier call
    ''' chose decimal or date.
    ''' </summary>
    Public Function Sorter(ByVal Col As Integer, ByVal SortKind As SortOrder) As IComparer
        m_intCol = Col
        m_enmSort = SortKind
        m_SortType = SortType.ByString
        Return Me
    End Function

    ''' <summary>
    ''' Sets all three settings at once and returns this comparer for direct use as a sorter.
    ''' </summary>
    Public Function Sorter(ByVal Col As Integer, ByVal SortKind As SortOrder, ByVal Type As SortType) As IComparer
        m_intCol = Col
        m_enmSort = SortKind
        m_SortType = Type
        Return Me
    End Function

End Class
End Namespace
