' Handles the MCE/EMAX tech class toggle and the refresh button for the test history form. A click
' on either tech button passes that button's Tag to LoadTechClassTypePanel. LoadTechClassTypePanel
' highlights the chosen button, sets the baseline flags, stores the choice in _comboSelection and
' calls startLoading. RefreshTests calls showAllTests and then writes the current test location
' index into the right tab's attributes.
Imports C1.Win.C1Chart
Imports AssetManager.UserInterface
Imports Newtonsoft.Json

Namespace belmemex.assetmanager
Partial Public Class TestHistoryForm
	Inherits Form
	Implements ZenroLin.Simplified.IFormStackable

	Private Class RowTag
		Public AllowHide As Boolean
		Public belmemex_mloc_id As String
		Public belmemex_mloc_type_id As String
		Public rowType As RowType
		Public testDateGMT As Date
	End Class
	Private Class ColumnTag
		Public TestDateTime As String
	End Class

	Private Enum RowType
		HeaderInfo = 0
		test_event
		test_scalar
		alarm_reg
		baseline
		blank
		demodblank
	End Enum

	Private Enum BelmemexTechClassType
		MCE = 1
		EMAX = 2
	End Enum

	Private Structure DataGraphArgs
		Public Property AssetOrgSite As String
		Public Property AssetUUID As String
		Public Property AssetSectionId As Integer
		Public Property TestTypeId As Integer
		Public Property SelectedDates As List(Of String)
	End Structure

	''' <summary>
	''' Typed as Object, so members of the charting component resolve late-bound at run time.
	''' </summary>
	Private _charting As Object

	Private Sub btnEMAX_Click(sender As Object, e As EventArgs) Handles btnEMAX.Click
		' The button's Tag must hold a BelmemexTechClassType value, 1 for MCE or 2 for EMAX,
		' because it is converted late-bound to that enum.
		LoadTechClassTypePanel(sender.tag)
	End Sub

	Private Sub btnMCE_Click(sender As Object, e As EventArgs) Handles btnMCE.Click
		LoadTechClassTypePanel(sender.tag)
	End Sub

	Private Sub btnSetSelected(button As Button)
		button.FlatAppearance.BorderSize = 2
		button.FlatAppearance.BorderColor = Color.LightSlateGray
		button.BackColor = Color.SkyBlue
	End Sub

	Private Sub btnSetUnselected(button As Button)
		button.FlatAppearance.BorderSize = 1
		button.FlatAppearance.BorderColor = Color.Gray
		button.BackColor = Color.LightSteelBlue
	End Sub

	''' <summary>
	''' Any value other than EMAX, MCE included, selects the MCE button.
	''' </summary>
	Private Sub LoadTechClassTypePanel(techTypeId As BelmemexTechClassType)

		If techTypeId = BelmemexTechClassType.EMAX Then
			btnSetSelected(btnEMAX)
			btnSetUnselected(btnMCE)
		Else
			btnSetSelected(btnMCE)
			btnSetUnselected(btnEMAX)
		End If

		_isBaselineCalculated = True
		_firstNumTestsRunOnce = True

		' The charting component is looked up only on the first load and cached for later calls.
		If _charting Is Nothing Then _charting = _ui.getComponentRef("Charting")
		' _comboSelection is assigned before startLoading is called.
		_comboSelection = techTypeId
		startLoading()

	End Sub

	Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
		Me.Close()
	End Sub

	Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
		MyBase.Show()
	End Sub

	Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
		RefreshTests()
	End Sub

	Private Sub RefreshTests()
		showAllTests(False)
		Dim iLeftTab As Integer = _leftTabControl.SelectedIndex
		' _viewedTests is indexed by the left tab index to find which right tab is shown under it.
		Dim iRightTab As Integer = _viewedTests(iLeftTab)
		' Assigning Text lets the combo box pick the matching item, so SelectedIndex follows
		' _testLocName.
		ComboBoxTestLocation.Text = _testLocName
		_rightTabAttribs.testLocSelectedIndex = ComboBoxTestLocation.SelectedIndex
		' The same index is also written late-bound to the Tag of the right tab page nested under
		' the current left tab.
		_leftTabControl.Controls.Item(iLeftTab).Controls(0).Controls.Item(iRightTab).Tag.testLocSelectedIndex = ComboBoxTestLocation.SelectedIndex

	End Sub
End Class
End Namespace
