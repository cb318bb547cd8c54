' Fetches fault-zone data for one asset through the "ProcessLayer" component's Diagnostic object
' and flattens the returned late-bound object into a DataSet named "FaultZones" with Abstract,
' Details and AssetInfo tables. The entry points differ only in where the asset comes from: the
' UI's active selection, a SelectionIdentifier, or a FaultZonesByAsset argument. Each one hands
' fresh reference objects to the diagnostic object before calling getFaultZone, then converts the
' result. Depending on the caller, the DataSet is returned or shown in a stackedDoughnutForm. The
' fetching entry points all read UI, so a UI reference has to be supplied first, for example
' through setUiRef.
Imports belmemex.util
Imports belmemex.db.BelmemexDbConstants

Namespace belmemex.diagnostic
Public Class DiagnosticInterface
	Inherits Global.belmemex.util.BelmemexController

	Private openFormData As OpenFormData

	Sub New(ByRef ref_objects As ReferenceObjects)
		MyBase.New(ref_objects)
		openFormData = OpenFormData.GetInstance()
	End Sub


	''' <summary>
	''' These write-only setters pass values to members of the base controller; nothing in this
	''' class reads Report, AssemblyLocation or PdO back.
	''' </summary>
	Public WriteOnly Property setReportRef() As Object
		Set(ByVal value As Object)
			Report = value
		End Set
	End Property

	Public WriteOnly Property setLocation() As String
		Set(ByVal value As String)
			AssemblyLocation = value
		End Set
	End Property

	Public Sub setpdoRef(ByRef pdo As Object)
		Me.PdO = pdo
	End Sub

	Public Sub setUiRef(ByRef UI As Object)
		setBelmemexControllerUI(UI)
	End Sub

	''' <summary>
	''' Reads str_params(0) as a reporting flag. When the flag is True, it opens the report window
	''' and returns an empty DataSet. When it is False, it returns the filled DataSet. When there is
	''' no data, it shows a message and returns Nothing.
	''' </summary>
	Public Function FaultZonesByActiveSelectionInterface(ByVal str_params As String()) As DataSet
		Dim ReportingMode As Boolean
		Dim faultzone_obj As Object
		Dim faultzone_dataset As New DataSet
		' Despite its name, iserror stays True on a successful conversion and becomes False only
		' when conversion fails, so the True branch below is the success path.
		Dim iserror As Boolean = True

		Try
			' CBool throws on an empty array or a string it cannot convert; the Catch below then
			' reports it and returns Nothing.
			ReportingMode = CBool(str_params(0))
			Dim process_layer As Object = UI.getComponentRef("ProcessLayer")
			Dim diag_obj As Object = process_layer.Diagnostic
			faultzone_obj = process_layer.FaultZone
			' Reference objects built from the current UI are handed to the diagnostic object
			' before getFaultZone is called on it.
			diag_obj.setRefObjects(ReferenceObjects.CreateReferenceObject(UI))
			faultzone_obj = diag_obj.getFaultZone(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID)
			' Conversion failure covers any exception raised while reading the result, so if
			' getFaultZone returns Nothing, the access to its Abstract member fails inside the
			' conversion and the "no information" message is shown.
			If Not Me.ConvertFaultZoneObjToDsFaultZone(faultzone_obj, faultzone_dataset) Then
				iserror = False
			End If
			If iserror Then
				If ReportingMode Then
					ShowFaultZonesReportByDataSetInterface(faultzone_dataset)
					' On the report path an empty DataSet is returned, so Nothing from this method
					' means only no data or an exception.
					Return New DataSet()
				Else
					Return faultzone_dataset
				End If
			Else
				MessageBox.Show(MultiLang.Translate("No FaultZone information exists for this asset."), MultiLang.Translate("No Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
				If UI.runningInSimplified Then
					' In simplified mode, the six listed panel buttons each get SetValues(True,
					' True) and the state is passed to the menu controller after the message
					' closes.
					Dim buttonstate As New Global.belmemex.util.SimpleControlPanelButtonsState(True)
					With buttonstate
						.ComposeNote.SetValues(True, True)
						.GoBack.SetValues(True, True)
						.TestSelection.SetValues(True, True)
						.FaultZone.SetValues(True, True)
						.TestHistory.SetValues(True, True)
						.MessageCenter.SetValues(True, True)
					End With
					UI.simplifiedmenucontroller.SetButtonEnabledState(buttonstate)

				End If
				Return Nothing
			End If

		Catch ex As Exception
			' Any exception, such as no active selection, is reported and returns Nothing.
			Debug.DisplayError(ex, "")
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Builds the three tables with Create_dsFaultZone, whose result is not checked, then copies
	''' every Abstract item and every Details item into rows and adds one AssetInfo row. The caller
	''' passes a new DataSet each time. Any exception returns False, and rows added before it stay
	''' in the DataSet.
	''' </summary>
	Public Function ConvertFaultZoneObjToDsFaultZone(ByRef faultzone_obj As Object, ByRef faultzone_dataset As DataSet) As Boolean
		Me.Create_dsFaultZone(faultzone_dataset)
		Try
			' The oAssets table is never added to the DataSet; it only supplies the column layout
			' for the rows that are stored in the Details Tag column.
			Dim oAssets As DataTable = New DataTable
			oAssets.Columns.Add(New DataColumn("Asset_UUID", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("belmemex_class_name", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("Asset_Name", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("belmemex_tech_class_id", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("test_type_id", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("belmemex_as_sect_id", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("belmemex_as_sect_name", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("test_name", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("MaxOfgmt_event", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("TestTypeLabel", Type.GetType("System.String"), ""))
			oAssets.Columns.Add(New DataColumn("Asset_Org_Site", Type.GetType("System.String"), ""))


			'Copy object information into dataset
			Dim dr As DataRow
			' Members are resolved late-bound at run time, so a missing member or a null
			' faultzone_obj throws here and the method returns False.
			For Each fz_mini As Object In faultzone_obj.Abstract
				dr = faultzone_dataset.Tables("Abstract").NewRow
				dr("FaultZone") = fz_mini.FaultZone
				dr("backcolor") = fz_mini.BackColor
				dr("forecolor") = fz_mini.ForeColor
				' The bold column is Boolean, so a value that cannot convert throws and ends the
				' conversion with False.
				dr("bold") = fz_mini.Bold
				dr("FaultZone_ID") = fz_mini.FaultZone_ID
				dr("severity_rank") = fz_mini.SeverityRank
				dr("Condition") = fz_mini.Condition
				faultzone_dataset.Tables("Abstract").Rows.Add(dr)
			Next

			For Each det As Object In faultzone_obj.Details
				Dim sig As Object = det
				dr = faultzone_dataset.Tables("Details").NewRow
				dr("FaultZone") = sig.FaultZone
				dr("TestTypeName") = sig.TestTypeName
				dr("FaultZone_ID") = sig.FaultZoneId
				dr("SubZone") = sig.SubZone
				dr("backColor") = sig.BackColor
				dr("Value") = sig.Value
				dr("TestTypeLabel") = sig.TestTypeLabel
				dr("belmemex_mloc_base_type_id") = sig.belmemex_mloc_base_type_id
				dr("TestDate") = sig.TestDate
				dr("foreColor") = sig.ForeColor
				dr("bold") = sig.Bold
				dr("TestTypeId") = sig.TestTypeID
				dr("tech_class_name") = sig.tech_class_name

				' A detail with no Source leaves Tag as DBNull. Otherwise Tag holds a detached
				' DataRow from oAssets with the source asset's identifiers.
				If Not sig.Source Is Nothing Then
					Dim oAsset As DataRow = oAssets.NewRow
					oAsset("Asset_Org_Site") = sig.Source.AssetOrgSite
					oAsset("belmemex_class_name") = sig.Source.BelmemexClassName
					oAsset("as_db_site") = sig.Source.AsDbSite
					oAsset("as_db_id") = sig.Source.AsDbId
					oAsset("as_type_code") = sig.Source.AsTypeCode
					oAsset("Asset_Name") = sig.Source.AssetName
					oAsset("belmemex_tech_class_id") = sig.Source.BelmemexTechClassId
					oAsset("test_type_id") = sig.Source.TestTypeId
					oAsset("belmemex_as_sect_id") = sig.Source.BelmemexAsSectId
					oAsset("belmemex_as_sect_name") = sig.Source.BelmemexAsSectName
					oAsset("belmemex_class_name") = sig.Source.BelmemexClassName
					oAsset("test_name") = sig.Source.TestName
					oAsset("MaxOfgmt_event") = sig.Source.MaxOfGmtEvent
					oAsset("TestTypeLabel") = sig.Source.TestTypeLabel
					oAsset("Asset_UUID") = sig.Source.AssetUUID
					' The Tag column is typed Object, so the DataRow itself is stored, and readers
					' cast it back to DataRow to reach the asset columns.
					dr("Tag") = oAsset
				End If
				faultzone_dataset.Tables("Details").Rows.Add(dr)
			Next

			' Exactly one AssetInfo row is written, with AssetID always set to an empty string.
			dr = faultzone_dataset.Tables("AssetInfo").NewRow
			dr("AssetID") = ""
			dr("AssetName") = faultzone_obj.AssetInfo.AssetName
			dr("AssetLocation") = faultzone_obj.AssetInfo.AssetLocation
			dr("AssetOrgSite") = faultzone_obj.AssetInfo.AssetOrgSite
			dr("AssetUUID") = faultzone_obj.AssetInfo.AssetUUID
			dr("AssetTypeID") = faultzone_obj.AssetInfo.AssetTypeId
			dr("as_db_id") = faultzone_obj.AssetInfo.AsDbId
			dr("as_db_site") = faultzone_obj.AssetInfo.AsDbSite
			dr("as_type_code") = faultzone_obj.AssetInfo.AsTypeCode
			dr("user_asset_id") = faultzone_obj.AssetInfo.UserAssetId
			faultzone_dataset.Tables("AssetInfo").Rows.Add(dr)
		Catch ex As Exception
			Return False
		End Try
		Return True
	End Function

	''' <summary>
	''' Names the DataSet "FaultZones" and adds the Abstract, Details and AssetInfo tables. All
	''' columns are strings except the two Boolean bold columns and the Object Tag column. Adding a
	''' table whose name already exists throws, which returns False; tables added earlier stay in
	''' place.
	''' </summary>
	Public Function Create_dsFaultZone(ByRef faultzone_dataset As DataSet) As Boolean
		Try

			faultzone_dataset.DataSetName = "FaultZones"
			Dim dt As DataTable = New DataTable("Abstract")

			'AbstractStructure
			dt.Columns.Add(New DataColumn("FaultZone", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("Condition", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("backcolor", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("forecolor", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("bold", Type.GetType("System.Boolean"), ""))
			dt.Columns.Add(New DataColumn("FaultZone_ID", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("severity_rank", Type.GetType("System.String"), ""))
			faultzone_dataset.Tables.Add(dt)

			'Details Structure
			dt = New DataTable("Details")
			dt.Columns.Add(New DataColumn("FaultZone", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("TestTypeName", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("TestTypeLabel", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("Value", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("TestDate", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("backColor", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("foreColor", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("SubZone", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("bold", Type.GetType("System.Boolean"), ""))
			' Tag holds the per-detail source asset row built during conversion.
			dt.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), ""))
			dt.Columns.Add(New DataColumn("FaultZone_ID", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("tech_class_name", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("belmemex_mloc_base_type_id", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("TestTypeId", Type.GetType("System.String"), ""))
			faultzone_dataset.Tables.Add(dt)


			'Asset Info Structure
			dt = New DataTable("AssetInfo")
			dt.Columns.Add(New DataColumn("AssetID", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("AssetOrgSite", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("AssetTypeID", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("user_asset_id", Type.GetType("System.String"), ""))
			dt.Columns.Add(New DataColumn("AssetUUID", Type.GetType("System.String"), ""))
			faultzone_dataset.Tables.Add(dt)
			Return True
		Catch ex As Exception

		End Try
		Return False
	End Function


	''' <summary>
	''' Uses the asset in selection_ident and returns the loaded stackedDoughnutForm without showing
	''' it or registering it with UI, so the caller decides how to display it. It returns Nothing
	''' after a "no information" message or after a reported exception.
	''' </summary>
	Public Function GetFaultZoneDisplayForSelection(ByVal selection_ident As ZenroLin.SelectionIdentifier, Optional ByVal test_controller As Object = Nothing) As ZenroLin.Simplified.IFormStackable

		Dim faultzone_dataset As New DataSet

		Try
			Dim puiData = Me.UI.getComponentRef("ProcessLayer")
			Dim diagData = puiData.Diagnostic
			Dim fz = puiData.FaultZone
			diagData.setRefObjects(ReferenceObjects.CreateReferenceObject(Me.UI))

			fz = diagData.getFaultZone(selection_ident.AssetOrgSite, selection_ident.AssetUUID)
			If Not ConvertFaultZoneObjToDsFaultZone(fz, faultzone_dataset) Then
				MessageBox.Show(MultiLang.Translate("No FaultZone information exists for this asset."), MultiLang.Translate("No Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
				Return Nothing
			Else
				' test_controller is Nothing unless the caller supplies it, and it is passed
				' straight to the form.
				Dim fz_form = New stackedDoughnutForm(Me.References, test_controller)
				fz_form.loadFaultZoneForm(faultzone_dataset)
				Return fz_form
			End If
		Catch ex As Exception
			Debug.DisplayError(ex, "")
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Works like the active-selection entry point, except that the asset and the report flag come
	''' from a FaultZonesByAsset object and no message or button update happens when there is no
	''' data.
	''' </summary>
	Public Function FaultZonesByAssetInterface(ByVal incoming_object As Object) As DataSet
		Dim faultzone_obj As Object
		Dim faultzone_dataset As New DataSet
		Dim iserror As Boolean = True
		Dim showreport As Boolean
		Dim es2 As New DataSet
		' This conversion runs before the Try, so an incoming_object of another type raises its
		' exception to the caller instead of being reported here.
		Dim fzByAsset As Global.belmemex.util.methodInterfaceObjects.FaultZonesByAsset = incoming_object

		Try

			showreport = fzByAsset.showreport
			Dim process_layer As Object = UI.getComponentRef("ProcessLayer")
			Dim diag_obj As Object = process_layer.Diagnostic
			faultzone_obj = process_layer.FaultZone
			diag_obj.setRefObjects(ReferenceObjects.CreateReferenceObject(UI))
			faultzone_obj = diag_obj.getFaultZone(fzByAsset.AssetOrgSite, fzByAsset.AssetUUID)
			If Not ConvertFaultZoneObjToDsFaultZone(faultzone_obj, faultzone_dataset) Then
				iserror = False
			End If
			If iserror Then
				If showreport Then
					ShowFaultZonesReportByDataSetInterface(faultzone_dataset)
					' es2 is the empty DataSet that marks the report path, matching the
					' active-selection entry point.
					Return es2
				Else
					Return faultzone_dataset
				End If
			Else
				' No data returns Nothing silently.
				Return Nothing
			End If

		Catch ex As Exception
			Debug.DisplayError(ex, "")
			Return Nothing
		End Try
	End Function


	''' <summary>
	''' Exceptions are reported through Debug.DisplayError, and a failure leaves no window.
	''' </summary>
	Public Sub ShowFaultZonesReportByDataSetInterface(ByVal faultzone_dataset As DataSet)
		' Loads the DataSet into a new stackedDoughnutForm without a test controller, centers it
		' on screen, and registers it with UI.addform before the modeless Show.
		Dim faultzone_form As stackedDoughnutForm
		Try
			faultzone_form = New stackedDoughnutForm(Me.References, Nothing)
			faultzone_form.loadFaultZoneForm(faultzone_dataset)
			faultzone_form.StartPosition = FormStartPosition.CenterScreen
			UI.addform(faultzone_form)
			faultzone_form.Show()
		Catch ex As Exception
			Debug.DisplayError(ex, "")
		End Try
	End Sub

End Class
End Namespace
