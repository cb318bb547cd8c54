' Lets the user choose a section and a test location for an asset's type-2 test, and hands the
' choices back through properties. FormIntialize asks the late-bound pdo object for the asset's
' tech summary and keeps the class name and ID. It then fills cboSection with the matching rows.
' Selecting index 0 raises cboSection_SelectedIndexChanged, which records SectionID, fetches the
' test setup dataset and calls LoadTestLocations. That method fills cboTestLocation, and its own
' change handler records LocationID. Only the OK button sets IsOK.
Imports belmemex.util

''' <summary>
''' The caller sets pdo, AssetUUID and AssetOrgSite before FormIntialize, then reads IsOK,
''' SectionID, LocationID and TechClassID once the dialog has closed.
''' </summary>
Public Class FormDataImportSettings
    Private _sectionID As Integer
    Private _locationID As Integer
    Private _techClassID As Integer
    Private _assetOrgSite As String
    Private _assetUUID As String
    Private _techClassName As String
    ''' <summary>
    ''' Typed as Object, so calls on it are resolved at run time and a missing method fails only
    ''' when called.
    ''' </summary>
    Private _PDO As Object

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Public Property SectionID() As Integer
        Get
            Return Me._sectionID
        End Get
        Set(ByVal value As Integer)
            Me._sectionID = value
        End Set
    End Property

    Public Property LocationID() As Integer
        Get
            Return Me._locationID
        End Get
        Set(ByVal value As Integer)
            Me._locationID = value
        End Set
    End Property

    Public Property AssetOrgSite() As String
        Get
            Return Me._assetOrgSite
        End Get
        Set(ByVal value As String)
            Me._assetOrgSite = value
        End Set
    End Property

    Public Property AssetUUID() As String
        Get
            Return Me._assetUUID
        End Get
        Set(ByVal value As String)
            Me._assetUUID = value
        End Set
    End Property

    Public Property TechClassName() As String
        Get
            Return Me._techClassName
        End Get
        Set(ByVal value As String)
            Me._techClassName = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as String over an Integer field, so each get and set converts the value, and a
    ''' non-numeric string throws on set.
    ''' </summary>
    Public Property TechClassID() As String
        Get
            Return Me._techClassID
        End Get
        Set(ByVal value As String)
            Me._techClassID = value
        End Set
    End Property

    Private _isOK As Boolean = False

    Public Property IsOK() As Boolean
        Get
            Return Me._isOK
        End Get
        Set(ByVal value As Boolean)
            Me._isOK = value
        End Set
    End Property

    Public Property pdo() As Object
        Get
            Return _PDO
        End Get
        Set(ByVal value As Object)
            _PDO = value
        End Set
    End Property

    Public Function FormIntialize() As Boolean

        Dim ret As Boolean = False
        Try


            ' Any exception in this block is caught below, and the method returns False without a
            ' message. That includes one from the section handler raised by the SelectedIndex
            ' change further down.
            Dim dataset As DataSet = _PDO.getBelmeMexTechSummaryByAssetList(_assetUUID)
            Dim foundRows() As DataRow

            ' DataTable.Select filter expression that keeps only the rows whose test_type_id is 2.
            foundRows = dataset.Tables(0).Select("test_type_id = 2")

            If foundRows.Length = 0 Then
                MessageBox.Show(MultiLang.Translate("No Test Selection data."), "Test Selection", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ret

            End If

            ' Class name and ID are taken from the first matching row only.
            _techClassName = foundRows(0).Item("belmemex_class_name")
            _techClassID = foundRows(0).Item("belmemex_tech_class_id")

            Me.cboSection.Items.Clear()
            Me.cboSection.DisplayMember = "Text"
            For Each rowTemp As DataRow In foundRows
                ' A ComboBox instance serves as the item holder. Its Text is shown through
                ' DisplayMember "Text", and its Tag carries the section ID that the handlers read
                ' back.
                Dim cbo As New ComboBox
                cbo.Text = rowTemp.Item("belmemex_as_sect_name")
                cbo.Tag = rowTemp.Item("belmemex_as_sect_id")
                Me.cboSection.Items.Add(cbo)
            Next
            ' Moves the selection from -1 after Clear to 0, which raises SelectedIndexChanged and
            ' so loads the locations before this method returns.
            Me.cboSection.SelectedIndex = 0
            ret = True
        Catch ex As Exception
            ret = False
        End Try

        Return ret

    End Function

    Public Sub LoadTestLocations(ByRef test_setup_dataset As DataSet)

        ' item name and tag is string type.
        Dim itemName As String
        Dim itemID As String

        Dim currentLocationID As Integer
        Dim locationArray() As DataRow
        Dim ltIdx As Integer
        Dim ordeSeq As Integer
        Dim curSecIndex As Integer

        ' Holds the section index here, then is reused for the location ID to preselect.
        currentLocationID = Me.cboSection.SelectedIndex
        ' The section Tag is concatenated into a quoted filter. For example, a tag of 7 gives
        ' "test_type_id = '2' and belmemex_as_sect_id = '7'".
        locationArray = test_setup_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = " & "'2'" & " and belmemex_as_sect_id = " & "'" & Me.cboSection.Items(currentLocationID).tag & "'")

        ' Only the first matching row sets the location to preselect; with none (the asset's PI
        ' test not set up) the first item is preselected.
        If locationArray.Length > 0 Then currentLocationID = locationArray(0).Item("test_loc_item_id")
        ' Every location item is listed, not only those of the chosen section.
        locationArray = test_setup_dataset.Tables("q_belmemex_test_loc_items_by_location").Select() ' (select all)
        cboTestLocation.Items.Clear()
        cboTestLocation.DisplayMember = "Text"
        curSecIndex = 0
        For ltIdx = 0 To locationArray.Length - 1
            Dim cbo As New ComboBox
            ordeSeq = locationArray(ltIdx).Item("ordering_seq")
            itemName = locationArray(ltIdx).Item("item_name")
            itemID = locationArray(ltIdx).Item("test_loc_item_id")


            ' Compares a String with an Integer through VB conversion. For example, itemID "5"
            ' matches currentLocationID 5.
            If itemID = currentLocationID Then
                curSecIndex = ltIdx
            End If
            ' add ordering seq to the displayed item name
            If ordeSeq < 0 Then
                ' do nothing
            ElseIf ordeSeq < 10 Then
                itemName = CStr(ordeSeq) & "  - " & itemName
            Else
                itemName = CStr(ordeSeq) & " - " & itemName
            End If

            cbo.Text = itemName
            cbo.Tag = itemID
            cboTestLocation.Items.Add(cbo)

        Next

        ' Clear reset the selection to -1, so this always raises
        ' cboTestLocation_SelectedIndexChanged, which stores LocationID.
        Me.cboTestLocation.SelectedIndex = curSecIndex

    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        ' IsOK stays False; closing ends the dialog and keeps the properties readable (the caller disposes the form).
        Me.Close()

    End Sub


    Private Sub cboSection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSection.SelectedIndexChanged

        ' Refetched on every section change.
        Dim dataset As DataSet = _PDO.getTestSetupDatasetByAsset(_assetOrgSite, _assetUUID)
        Dim currentIndex As Integer

        currentIndex = Me.cboSection.SelectedIndex
        ' Tag is Object, so it is converted to Integer at run time.
        Me._sectionID = cboSection.Items(currentIndex).tag
        LoadTestLocations(dataset)

    End Sub

    Private Sub cboTestLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTestLocation.SelectedIndexChanged
        Dim currentIndex As Integer

        currentIndex = Me.cboTestLocation.SelectedIndex
        Me._locationID = cboTestLocation.Items(currentIndex).tag
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' Set before Close so the caller reads True after the dialog ends.
        Me._isOK = True
        Me.Close()
    End Sub
End Class
