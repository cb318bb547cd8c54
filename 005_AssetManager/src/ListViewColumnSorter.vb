' ListView列排序类
Public Class ListViewColumnSorter
    Implements System.Collections.IComparer

    ' ''' <summary>
    ' ''' 指定按照那列排序
    ' ''' </summary>
    Private ColumnToSort As Integer

    ' ''' <summary>
    ' ''' 指定排序的方式
    ' ''' </summary>
    Private OrderOfSort As SortOrder

    ' ''' <summary>
    ' ''' 声明CaseInsensitiveComparer类对象，
    ' ''' </summary>
    Private ObjectCompare As System.Collections.CaseInsensitiveComparer

    ' ''' <summary>
    ' ''' 构造函数
    ' ''' </summary>
    Public Sub New()

        ' 默认按照第一列排序
        ColumnToSort = 0

        ' 排序方式为：不进行排序
        OrderOfSort = SortOrder.None

        ' 初始化CaseInsensitiveComparer类对象
        ObjectCompare = New System.Collections.CaseInsensitiveComparer()
    End Sub

    ' ''' <summary>
    ' ''' 重写Compare比较方法
    ' ''' </summary>
    ' ''' <param name="x">L_show_data的x行</param>
    ' ''' <param name="y">L_show_data的y行</param>
    ' ''' <returns>比较的结果，负数(x<y)，0(x=y),正数(x>y)</returns>    
    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        ' 将比较对象转换为ListViewItem对象
        Dim myListViewItemX As ListViewItem = DirectCast(x, ListViewItem)
        ' DirectCast throws InvalidCastException if the list holds anything but ListViewItem
        ' objects, and both items must have a subitem at ColumnToSort.
        Dim myListViewItemY As ListViewItem = DirectCast(y, ListViewItem)

        '' 获取比较结果
        Dim compareResult = ObjectCompare.Compare(myListViewItemX.SubItems(ColumnToSort).Text, myListViewItemY.SubItems(ColumnToSort).Text)

        ' In both orders an empty cell counts as larger than any non-empty text, so blanks go last
        ' when ascending and first when descending.
        If OrderOfSort = SortOrder.Ascending Then
            ' Ascending with only y blank: the case-insensitive result is normally positive here,
            ' so negating it puts the non-empty x before the blank y.
            If myListViewItemY.SubItems(ColumnToSort).Text = "" And myListViewItemX.SubItems(ColumnToSort).Text <> "" Then
                ' A zero result means the comparer saw the two texts as equal, so they are
                ' reported equal rather than reordered.
                If compareResult = 0 Then
                    Return 0
                Else
                    Return -compareResult
                End If
            ElseIf myListViewItemY.SubItems(ColumnToSort).Text <> "" And myListViewItemX.SubItems(ColumnToSort).Text = "" Then
                If compareResult = 0 Then
                    Return 0
                Else
                    Return -compareResult
                End If
            End If
            ' Neither cell blank, or both blank: the plain ascending result.
            Return compareResult
        ElseIf OrderOfSort = SortOrder.Descending Then
            ' Descending normally negates the result; returning it unnegated here keeps blanks
            ' ahead, e.g. x="abc", y="" gives a positive value, so y comes first.
            If myListViewItemY.SubItems(ColumnToSort).Text = "" And myListViewItemX.SubItems(ColumnToSort).Text <> "" Then
                If compareResult = 0 Then
                    Return 0
                Else
                    Return compareResult
                End If
            ElseIf myListViewItemY.SubItems(ColumnToSort).Text <> "" And myListViewItemX.SubItems(ColumnToSort).Text = "" Then
                If compareResult = 0 Then
                    Return 0
                Else
                    Return compareResult
                End If
            End If
            '' 根据上面的比较结果返回正负数
            Return -compareResult
        Else
            ' 返回0，不比较
            Return 0
        End If
    End Function

    ' ''' <summary>
    ' ''' 获取或设置按照哪一列排序
    ' ''' </summary>
    Public Property SortColumn() As Integer
        Get
            Return ColumnToSort
        End Get
        Set(value As Integer)
            ' There is no range check, so an index beyond an item's SubItems makes Compare throw
            ' during sorting.
            ColumnToSort = value
        End Set
    End Property

    ' ''' <summary>
    ' ''' 获取或设置排序方式
    ' ''' </summary>
    Property Order() As SortOrder
        Get
            Return OrderOfSort
        End Get
        Set(value As SortOrder)
            ' Any value other than Ascending or Descending makes Compare report every pair as
            ' equal.
            OrderOfSort = value
        End Set
    End Property
End Class
