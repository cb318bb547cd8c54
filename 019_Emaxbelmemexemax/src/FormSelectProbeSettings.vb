Imports belmemex.util

Public Class FormSelectProbeSettings
	Inherits ClsFormControlUtil
	Private _mainPanelList() As Panel
	Private _isLoaded As Boolean
	Private _assemblyLocation As String
	Private _dsTestSetup As DataSet
	Private _PDO As Object
	''' <summary>
	''' This must be set before Save &amp; Continue, because SetProbeAsdefault calls it late-bound.
	''' </summary>
	Public Sub setpdoRef(ByRef pdo As Object)
		_PDO = pdo
	End Sub
	''' <summary>
	''' This must be set before FormInitialize, because the calibration file path is built from it.
	''' </summary>
	Public WriteOnly Property setAssemblyLocation() As String
		Set(ByVal value As String)
			_assemblyLocation = value
		End Set
	End Property

	Public Sub New(ByVal references As ReferenceObjects)
		MyBase.New(references)
		InitializeComponent()
	End Sub

	''' <summary>
	''' Exceptions are caught and shown in a message box, so _isLoaded stays False.
	''' </summary>
	Public Sub FormInitialize(ByRef dsTestSetup As DataSet)
		Try
			_dsTestSetup = dsTestSetup

			' Setup the display area(s)
			ReDim _mainPanelList(2)
			_mainPanelList(0) = PanelMessage
			_mainPanelList(1) = PanelProbeSetting
			_mainPanelList(2) = PanelCmdButtons

			' Always display data
			Call SelectDisplayInformation()
			_isLoaded = True
		Catch ex As Exception
			MessageBox.Show(ex.Message, MultiLang.Translate("Probe Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Public Sub SelectDisplayInformation()

		Dim cnt As Integer
		Dim tlpHeight As Integer

		' Enable all desired controls
		For cnt = 0 To _mainPanelList.GetUpperBound(0)
			_mainPanelList(cnt).Enabled = True
			_mainPanelList(cnt).Visible = True
		Next

		'Fill Probe setting Combo
		load_cboProbeSetting()

		' If first time, shrink the form size to fit
		If Not _isLoaded Then
			' This runs only on the first display. It subtracts the heights of panels left
			' disabled.
			For cnt = 0 To _mainPanelList.GetUpperBound(0)
				If Not _mainPanelList(cnt).Enabled Then tlpHeight += _mainPanelList(cnt).Height
			Next
			Me.Height = Me.Height - tlpHeight
		End If

	End Sub

	Private Sub load_cboProbeSetting()
		'Empty the combo
		cboProbeSetting.Items.Clear()

		'Fill it again by adding the items as combo - one for each record in the q_belmemex_test_probe table with valid calibrations
		SetProbeLabelAndCombo(cboProbeSetting, lblProbeSetting)
	End Sub

	'**************************************************************************************
	'*  Purpose: Set the probe settings label when the q_belmemex_ts_probe table has a record
	'*             with test type 16 or 18 and
	'*             Fill the combobox items with the probes that have valid calibrations
	'**************************************************************************************

	Private Function SetProbeLabelAndCombo(ByRef cbo As ComboBox, ByRef lbl As Label) As Boolean

		Dim indx4 As Short
		Dim probeIndex As Short = -1

		Try
			' Clear out combo and label
			lbl.Text = ""
			cbo.Items.Clear()
			cbo.Text = ""
			cbo.DisplayMember = "Text"

			' Find probe for test types 16 and 18
			Dim rows() As DataRow
			' Only rows(0) is used later. getChangesAndUpdate must use the same filter so it
			' updates the same row.
			rows = _dsTestSetup.Tables("q_belmemex_ts_probe").Select("test_type_id='16' or test_type_id='18'")
			' An early exit returns False and leaves the label and combo empty.
			If rows.Length = 0 Then Exit Function

			' Set the probe label
			lbl.Text = MultiLang.Translate("Probe Settings")
			' Set combo style
			cbo.DropDownStyle = ComboBoxStyle.DropDownList

			' Build array of valid probes (for which valid cals exist)
			Dim ds As DataSet
			Dim fileName As String
			Dim powerCalRows() As DataRow
			Dim currentCalRows() As DataRow
			Dim validCals As Boolean
			Dim probeIndx As Integer

			ds = New DataSet
			fileName = "EmaxCal.xml"
			' A Modular flag of 1 reads emaxprb.xml. The loop below checks the same flag to pick
			' the Power_Cal/Current_Cal tables or the Probe_Output table.
			If UI.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 1 Then
				fileName = "emaxprb.xml"
			End If
			Try
				ds.ReadXml(System.IO.Path.Combine(_assemblyLocation, fileName))
			Catch ex As Exception
				MsgBox(MultiLang.Translate("Invalid " + fileName + " File. Please verify and try again."), vbOKOnly + vbCritical, MultiLang.Translate("Emax Test Selection"))
				SetProbeLabelAndCombo = False
				Exit Function
			End Try

			' Select all probes from ample setup
			Dim prbrows() As DataRow
			prbrows = _dsTestSetup.Tables("q_belmemex_test_probe").Select
			If prbrows.Length = 0 Then Exit Function

			probeIndx = 0
			For indx4 = 0 To CShort(prbrows.GetUpperBound(0))
				' Get cal data
				If UI.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 0 Then
					powerCalRows = ds.Tables("Power_Cal").Select("INT_PROBE_INDEX ='" & prbrows(indx4)("probe_id") & "'", "DAT_DATE_TIME DESC")
					currentCalRows = ds.Tables("Current_Cal").Select("INT_PROBE_INDEX ='" & prbrows(indx4)("probe_id") & "'", "DAT_DATE_TIME DESC")
					validCals = False
					If powerCalRows.Length > 0 And currentCalRows.Length > 0 Then
						' Make culture invariant string - NOT using current culture (cultures differ point/comma)
						Dim cultureInfoFP As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
						' A probe counts as calibrated only when all six coefficients (A, B, C of
						' its newest power and newest current calibration) parse as positive.
						' Values are parsed with the invariant culture, so a value such as "1.5"
						' reads the same on comma-decimal systems.
						If CStr(Single.Parse(CStr(powerCalRows(0)("SGL_CAL_A")), cultureInfoFP)) > 0 And CStr(Single.Parse(CStr(powerCalRows(0)("SGL_CAL_B")), cultureInfoFP)) > 0 And CStr(Single.Parse(CStr(powerCalRows(0)("SGL_CAL_C")), cultureInfoFP)) > 0 And CStr(Single.Parse(CStr(currentCalRows(0)("SGL_CAL_A")), cultureInfoFP)) > 0 And CStr(Single.Parse(CStr(currentCalRows(0)("SGL_CAL_B")), cultureInfoFP)) > 0 And CStr(Single.Parse(CStr(currentCalRows(0)("SGL_CAL_C")), cultureInfoFP)) > 0 Then
							validCals = True
						End If
					End If
				Else
					currentCalRows = ds.Tables("Probe_Output").Select("INT_PROBE_INDEX ='" & prbrows(indx4)("probe_id") & "'")
					validCals = False
					If currentCalRows.Length > 0 Then
						validCals = True
					End If
				End If
				' Addd to combo
				If validCals Then
					' A ComboBox serves only as an item holder: DisplayMember "Text" shows the
					' probe name. Tag(0) is the ts_probe row and Tag(1) is the test_probe row that
					' getChangesAndUpdate reads.
					Dim item As New ComboBox
					item.Text = CStr(prbrows(indx4)("probe_name"))
					Dim refs As New ArrayList
					refs.Add(rows(0))
					refs.Add(prbrows(indx4))
					item.Tag = refs
					cbo.Items.Add(item)
					probeIndx = probeIndx + 1
				End If
			Next
			' With no calibrated probe the selection stays empty. Selecting raises
			' SelectedIndexChanged, which enables OK.
			If cbo.Items.Count > 0 Then cbo.SelectedIndex = 0

			' Clean up Memory
			rows = Nothing
			prbrows = Nothing


			SetProbeLabelAndCombo = True
		Catch ex As System.Exception
			Throw ex
		End Try
	End Function

	Private Sub cboProbeSetting_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProbeSetting.SelectedIndexChanged
		cmdOK.Enabled = True
	End Sub

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
		' Need to update the dataset with changes
		If getChangesAndUpdate() Then
			Me.DialogResult = DialogResult.OK
		Else
			Me.DialogResult = DialogResult.Cancel
		End If
		Me.Close()
	End Sub
	Private Sub cmdSaveContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveContinue.Click
		' Need to update the dataset with changes
		If getChangesAndUpdate() Then
			' Set Probe as default
			SetProbeAsdefault()
			Me.DialogResult = DialogResult.OK
		Else
			Me.DialogResult = DialogResult.Cancel
		End If
		Me.Close()
	End Sub
	Private Function getChangesAndUpdate() As Boolean

		Try
			Dim rows() As DataRow
			rows = _dsTestSetup.Tables("q_belmemex_ts_probe").Select("test_type_id='16' OR test_type_id='18'")
			' With no selection or no matching row, this throws. The catch shows the error and
			' returns False, so the dialog closes with Cancel.
			rows(0)("probe_id") = cboProbeSetting.SelectedItem.Tag(1)("probe_id")

			getChangesAndUpdate = True
		Catch ex As Exception
			MessageBox.Show(ex.Message, MultiLang.Translate("Probe Selection - Change"), MessageBoxButtons.OK, MessageBoxIcon.Error)
			getChangesAndUpdate = False
		End Try

	End Function

	Private Sub SetProbeAsdefault()
		'Set the probe id selected as the default.
		Cursor.Current = Cursors.WaitCursor
		Try
			' Save site dataset changes - going to test setup tab
			' NOTE: Site CONTACT info changes are already stored in the contact table

			Call _PDO.editAssetTestSetupDataset(_dsTestSetup, UI.activeSelection.site.site_code)

			' Changes are accepted only after the save call returns. Copy gives the active test
			' its own setup, so later edits here do not reach it.
			_dsTestSetup.AcceptChanges()
			UI.activeSelection.test.test_setup = _dsTestSetup.Copy

		Catch ex As Exception
			MessageBox.Show(ex.Message, MultiLang.Translate("Probe Selection - Save"), MessageBoxButtons.OK, MessageBoxIcon.Error)

		End Try
		Cursor.Current = Cursors.AppStarting

	End Sub

End Class
