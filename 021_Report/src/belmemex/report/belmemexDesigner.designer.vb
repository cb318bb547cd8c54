Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports System.ComponentModel
Imports System.Windows.Forms
Imports belmemex.util
Imports belmemex.util.Utility_methods
Imports System.Data.SqlClient

Namespace belmemex.report
	Partial Public Class belmemexDesigner
		Inherits GrapeCity.ActiveReports.Design.Designer

#Region "Property Declarations"
		Public dsTestTypes As DataSet
		Private _pdo As Object
		Private _assetLocation As Object
		Private _contextMenuControlName As String = ""
		Private _contextMenuSectionName As String = ""
        Public reloadFromData As Boolean = False

        Private _SaveOnClose As Boolean = False
        Public Property SaveOnClose As Boolean
            Get
                Return _SaveOnClose
            End Get
            Set(value As Boolean)
                _SaveOnClose = value
            End Set
        End Property

#End Region

#Region "Constants & variables"
		Const MaxLargeSpreadRows As Short = 24
		Const MaxSmallSpreadRows As Short = 11
		Const MaxSpreadCols As Short = 5

		'----export string types and objects----
        Protected _dsAssetList As DataSet
        Protected _assetOrgSite As String = ""
        Protected _assetUUID As String = ""
        Protected _assetName As String = ""

		Protected currentBelmeMexReportTemplate_name As String
        Protected currentHighLightedShape As GrapeCity.ActiveReports.SectionReportModel.Shape
        Protected currentHighLightedShapeOrigColor As System.Drawing.Color
        Protected DragOverHighLightedShapeOrigColor As System.Drawing.Color

#End Region

#Region "Designer"
		Private components As System.ComponentModel.IContainer
		Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
		Friend WithEvents MICPicture As System.Windows.Forms.MenuItem
		Friend WithEvents MICSpread As System.Windows.Forms.MenuItem
		Friend WithEvents MIInsert As System.Windows.Forms.MenuItem
		Friend WithEvents MIPaste As System.Windows.Forms.MenuItem
		Friend WithEvents MINothing As System.Windows.Forms.MenuItem
		Friend WithEvents MIOpen As System.Windows.Forms.MenuItem

		Public Sub New()
			InitializeComponent()
		End Sub

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If components IsNot Nothing Then components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(belmemexDesigner))
			Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
			Me.MIInsert = New System.Windows.Forms.MenuItem()
			Me.MICPicture = New System.Windows.Forms.MenuItem()
			Me.MICSpread = New System.Windows.Forms.MenuItem()
			Me.MIPaste = New System.Windows.Forms.MenuItem()
			Me.MINothing = New System.Windows.Forms.MenuItem()
			Me.MIOpen = New System.Windows.Forms.MenuItem()
			Me.SuspendLayout()
			Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIInsert, Me.MIPaste, Me.MINothing, Me.MIOpen})
			resources.ApplyResources(Me.MIInsert, "MIInsert")
			Me.MIInsert.Index = 0
			Me.MIInsert.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MICPicture, Me.MICSpread})
			Me.MICPicture.Index = 0
			resources.ApplyResources(Me.MICPicture, "MICPicture")
			Me.MICSpread.Index = 1
			resources.ApplyResources(Me.MICSpread, "MICSpread")
			Me.MIPaste.Index = 1
			resources.ApplyResources(Me.MIPaste, "MIPaste")
			Me.MINothing.Index = 2
			resources.ApplyResources(Me.MINothing, "MINothing")
			Me.MIOpen.Index = 3
			resources.ApplyResources(Me.MIOpen, "MIOpen")
			resources.ApplyResources(Me, "$this")
			Me.Name = "belmemexDesigner"
			Me.ReportTabsVisible = False
			Me.ResumeLayout(False)
		End Sub
#End Region

#Region "Methods"
		Public Sub setUIRef(ByRef UI As Object)
			_ui = UI
		End Sub
		Public Sub setPDORef(ByRef PDO As Object)
			_pdo = PDO
		End Sub

		Public Property AssetLocation As String
			Get
				Return _assetLocation
			End Get
			Set(value As String)
				_assetLocation = value
			End Set
		End Property

#Region "Custom Context Menu"

		Public Sub MyBase_ContextMenuOpen(sender As Object, e As GrapeCity.ActiveReports.Design.ContextMenuOpenArgs)
			e.Cancel = True
		End Sub

		Public Sub Open_Click(sender As Object, e As EventArgs)

			Dim cc As GrapeCity.ActiveReports.SectionReportModel.ARControl = MyBase.Selection(0) 'the border
			Dim controlName As String = Mid(cc.Name, "ShapeBorder_ ".Length)
			Dim currentControl As GrapeCity.ActiveReports.SectionReportModel.ARControl = Nothing
			For Each c As GrapeCity.ActiveReports.SectionReportModel.ARControl In cc.Parent.controls
				If c.Name = controlName Then
					currentControl = c
					Exit For
				End If
			Next
			If currentControl IsNot Nothing Then
				If currentControl.Tag Is Nothing Then
					'no tag data
					MessageBox.Show(MultiLang.Translate("Please make a selection."), MultiLang.Translate("Nothing Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					Try
						If currentControl.Tag.ObjectType = "chart" Then
                            'get chart export information
                            Dim CI As New Global.belmemex.util.methodInterfaceObjects.ChartInfoForReport
                            CI.GraphID = currentControl.Tag.ObjectID
                            CI.AssetOrgSite = currentControl.Tag.SiteID
                            CI.AssetUUID = currentControl.Tag.AssetUUID
                            CI.TestTypeID = currentControl.Tag.TestTypeID
                            CI.GMTTestDateTime = currentControl.Tag.GMTEvent
                            CI.belmemex_as_sect_id = currentControl.Tag.SectionID
                            CI.ComponentID = currentControl.Tag.ComponentID
                            CI.Chart_export_type = currentControl.Tag.ObjectType

                            Dim refer = _ui.getcomponentref(currentControl.Tag.ComponentID)
                            If refer IsNot Nothing Then
								refer.methodinterface("openChartForm", CI)
							End If
						Else 'assume its a spread
							Dim ThD As New Global.belmemex.util.methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface
							'see if we can find a tech type ...
							For Each rrow As DataRow In dsTestTypes.Tables("q_belmemex_test_type_by_asset_section").Rows
								If rrow("test_type_id").ToString = currentControl.Tag.TestTypeID Then
									ThD.techTypeId = rrow("belmemex_tech_class_id")
									Exit For
								End If
							Next
							ThD.AssetOrgSite = _currentSelection.s_assetOrgSite
							ThD.as_db_site = _currentSelection.s_asDBSite
							ThD.as_db_id = _currentSelection.s_asDBID
							ThD.as_Type_Code = _currentSelection.s_asTypeCode
							ThD.AssetName = _currentSelection.s_assetName
							ThD.test_type_id = currentControl.Tag.TestTypeID
							ThD.belmemex_as_sect_id = currentControl.Tag.SectionID
							ThD.AssetUUID = _currentSelection.s_assetUUID
							If currentControl.Tag.ObjectType = "spread" Then
								Dim refer = _ui.getcomponentref(currentControl.Tag.ComponentID)
								If refer IsNot Nothing Then
									refer.methodinterface("showTestHistoryByTestTypeAndSectionInterface", ThD)
								End If
							ElseIf currentControl.Tag.ObjectType = "nameplate information" Then
								Dim refer = _ui.getcomponentref("AssetManager")
								If refer IsNot Nothing Then
									refer.methodinterface("editNamePlateFromReport", ThD)
								End If
							End If
						End If
					Catch ex As Exception
						MessageBox.Show(MultiLang.Translate("The Selected Component is Not Available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
					End Try
				End If
			Else
				'no selection made
				MessageBox.Show(MultiLang.Translate("No Selection Made"), MultiLang.Translate("Nothing Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End Sub

#End Region


#End Region

    End Class
End Namespace
