' Lists the names from the "item" table of a supplied DataSet and asks the user for a new position
' number for the current selection. The caller sets the DataSet and the item count, calls
' formInitialize, and after the dialog reads apply_click and ChangeOrder. A valid entry hides the
' form rather than closing it, so both fields can still be read.
Imports System.Windows.Forms
Imports belmemex.util
Imports System.Data
Imports belmemex

Namespace belmemex.assetmanager
Public Class FormOrderListView
  Private Shared myInstance As AssetInterface
  Private _assetInterface As AssetInterface = AssetInterface.GetInstance()
  Private TreeTagDS As DataSet = New DataSet
  Public ListViewCount As Integer
  Public ChangeOrder As Integer
  Public apply_click As Boolean = False

  Public Sub New()
    InitializeComponent()
  End Sub
  Public Sub setListViewSelectionDS(ByRef TreeTagDS As DataSet)
    Me.TreeTagDS = TreeTagDS
  End Sub
  Public Sub setListViewCount(ListViewCount As Integer)
    Me.ListViewCount = ListViewCount
  End Sub
  Public Sub formInitialize()
    Cursor.Current = Cursors.WaitCursor
    Dim treeTagDR As DataRow
    Dim treeTagLVI As ListViewItem
    Try
      ' Each row needs a "name" column; a missing table or column is caught and reported, and rows
      ' added before the failure stay listed.
      For Each treeTagDR In Me.TreeTagDS.Tables("item").Rows
        treeTagLVI = New ListViewItem(CStr(treeTagDR("name")))
        Me.ListView1.Items.Add(treeTagLVI)
      Next
      Label3.Text = MultiLang.Translate("Enter a new order for the current selection of items:")
    Catch ex As Exception
      MessageBox.Show(MultiLang.TranslateFormat("Form failed to initialize - {0}", ex.Message), MultiLang.Translate("Form Status"))
    End Try
    Cursor.Current = Cursors.Default
  End Sub
  Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
    Me.Close()
  End Sub

  Private Sub ButtonApply_Click(sender As Object, e As EventArgs) Handles ButtonApply.Click
    ' Val returns 0 for text with no leading number, which fails the range check. With
    ' ListViewCount 4, entering "2" sets ChangeOrder to 2 and apply_click to True, while "6" shows
    ' a message and closes with apply_click still False.
    ChangeOrder = Val(NewOrder.Text)
    If ChangeOrder > 0 And ChangeOrder <= ListViewCount Then
      apply_click = True
      Me.Hide()
    Else
      MessageBox.Show(MultiLang.TranslateFormat("Enter a value between 1 and {0}", ListViewCount))
      Me.Close()
    End If

  End Sub
End Class
End Namespace
