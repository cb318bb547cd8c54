''' <summary>
''' Dialog that lists test locations in a combo box and reports the chosen one back to its caller.
''' The constructor fills the box with cboBoxItemTestLocation items built from string pairs and
''' preselects the item whose id matches the given id. Save copies the selected item's text and
''' index into the fields that TestLocationString and TestLocationIndex return, while the setters of
''' those properties drive the combo box selection. The browse button only raises ShowTestLocations
''' for a listener, and DisableButtons makes the dialog read-only.
''' </summary>
Public Class FormChangeTestLocation
    ''' <summary>
    ''' Combo box item that pairs a numeric id with display text; ToString returns the text, so the
    ''' box shows it.
    ''' </summary>
    Public Class cboBoxItemTestLocation
        Private _testLocItemId As Integer
        Private _testLocText As String
        Public ReadOnly Property getTestLocItemID() As Integer
            Get
                Return _testLocItemId
            End Get
        End Property
        Public ReadOnly Property tag() As Integer
            Get
                Return _testLocItemId
            End Get
        End Property
        Public ReadOnly Property getText() As String
            Get
                Return _testLocText
            End Get
        End Property
        Public Sub New(test_loc_item_id As Integer, display_text As String)
            _testLocItemId = test_loc_item_id
            _testLocText = display_text
        End Sub
        Public Overrides Function ToString() As String
            Return _testLocText
        End Function
    End Class

    Private _testLocation As String
    Private _testlocationIndex As Integer
    Public Event ShowTestLocations()

    Public Sub New(ByVal test_locations_list As List(Of String()), selected_test_loc_item_id As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        CenterToScreen()
        ' Add any initialization after the InitializeComponent() call.
        Me.testLocations.Items.Clear()

        Dim selected_test_location_iter As Integer = 0
        Dim iteration As Integer = 0
        For Each test_location As String() In test_locations_list
            ' Element 1 is the id, implicitly converted from String to Integer, and element 0 is
            ' the display text.
            Dim testLocationItem = New cboBoxItemTestLocation(test_location(1), test_location(0))

            testLocations.Items.Add(testLocationItem)
            If CDbl(test_location(1)) = selected_test_loc_item_id Then
                ' If several entries match, the last one wins; with no match, the first item stays
                ' selected.
                selected_test_location_iter = iteration
            End If
            iteration += 1
        Next


        ' The list must hold at least one entry, since index 0 is selected even when nothing
        ' matched.
        testLocations.SelectedIndex = selected_test_location_iter
    End Sub

    ''' <summary>
    ''' Exposed as String but stored as Integer, so the value is converted implicitly both ways.
    ''' </summary>
    Public Property TestLocationIndex() As String
        Get
            Return Me._testlocationIndex
        End Get
        Set(ByVal value As String)
            Me._testlocationIndex = value
            testLocations.SelectedIndex = Me._testlocationIndex
        End Set
    End Property

    Public Property TestLocationString() As String
        Get
            Return Me._testLocation
        End Get
        Set(ByVal value As String)
            Me._testLocation = value
            testLocations.SelectedItem = _testLocation
            ' The items are item objects, so the match is made on their displayed text, and the
            ' first equal text is selected.
            For Each item As Object In testLocations.Items
                If String.Equals(item.ToString(), _testLocation) Then
                    testLocations.SelectedItem = item
                    Exit For
                End If
            Next
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseButton.Click
        RaiseEvent ShowTestLocations()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim testLocObj As cboBoxItemTestLocation
        testLocObj = testLocations.SelectedItem
        ' The properties reflect the combo box only after Save has been clicked.
        _testLocation = testLocObj.getText
        _testlocationIndex = testLocations.SelectedIndex
    End Sub

    Public Sub DisableButtons()
        btnSave.Enabled = False
        testLocations.Enabled = False
        browseButton.Enabled = False
    End Sub
End Class
