' Sets up the SCM configuration form for one channel and works out per-slot ratios from what the
' user has entered. The constructor copies the shared references and the channel, EAC and asset
' identifiers into fields that the rest of the partial class reads, and turns on the wait cursor.
' init then registers the form through AzureBus and marks it initialized. buildCalculatedLabels
' works through slots 1 to 4 in turn and fills a sensor ratio and a second ratio for each. It
' reads _dtChannelItems and _dtSCMOnChannel, so those tables must be loaded before it is called.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports belmemexVBTools.eac
Imports belmemexVBTools.bucket
Imports belmemexVB6Tools.measDateTimeLib
Imports ScottPlot
Imports belmemexVBTools.sensor
Imports belmemexVBTools.channel
Imports System.Math

Partial Public Class FormEAC_SCMConfiguration
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Fixed conversion factors for slots 1 to 4, stored as text and starting out empty.
    ''' </summary>
    Private _fixedConversionFactor_slot1 As String = ""
    Private _fixedConversionFactor_slot2 As String = ""
    Private _fixedConversionFactor_slot3 As String = ""
    Private _fixedConversionFactor_slot4 As String = ""

    Private _finishedBuildingEntireForm As Boolean = False


    ''' <summary>
    ''' parent_form is optional and passed ByRef. It is kept only as an Object, so any kind of
    ''' caller can pass itself in.
    ''' </summary>
    Public Sub New(ByRef reference_objects As ReferenceObjects, ByVal channel_UUID As String, ByVal eac_UUID As String, ByVal correct_test_setup_data As Boolean, ByVal asset_uuid As String, ByVal asset_org_site As String, ByVal has_drive As Boolean, Optional ByRef parent_form As Object = Nothing)
        ' The base form is built first, with the shared references and True.
        MyBase.New(reference_objects, True)

        Try

            _refs = reference_objects

            InitializeComponent()
            ' The wait cursor is only turned back off in the Catch block below, so it stays on
            ' after a successful construction.
            Application.UseWaitCursor = True

            _pdl = reference_objects.Pdo

            _channelUUID = channel_UUID

            _ui = reference_objects.UI


            _eacUUID = eac_UUID


            _correctTestSetupData = correct_test_setup_data

            _AssetUUID = asset_uuid
            _AssetOrgSite = asset_org_site
            _driveEnabled = has_drive
            _parentObject = parent_form


        Catch ex As Exception
            ' On failure the cursor is reset, and DoEvents lets the change show before the modal
            ' error box opens.
            Me.Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()
            MessageBox.Show(ex.ToString())
        End Try

    End Sub

#Region "form and base class controls"


    Public WriteOnly Property setAssemblyLocationRef As String
        Set(value As String)
            _assemblyLocation = value

        End Set
    End Property

    Public Sub init(Optional ByVal is_initial_start As Boolean = False)
        Try

            ' Registration runs before the flag is set, so if it throws, _formInitialized stays
            ' False and the error is only reported.
            AzureBus.AddObjectToParentList(Me)

            _formInitialized = True

        Catch ex As Exception
            Debug.DisplayError(ex, "error loading azure")
        End Try
    End Sub

    Private Sub buildCalculatedLabels()
        If comboSCMConfig_slot1.Visible Then
            ' Takes the first channel item in slot "1" whose application_type is non-zero. If
            ' there is none, the slot's ratios keep their previous values.
            Dim row As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "1" And column("application_type") <> 0).FirstOrDefault()

            If Not IsNothing(row) Then
                _sensorRatio_slot1 = Convert.ToDouble(txtBoxSensorInRating_slot1.Text.Trim()).ToString() / Convert.ToDouble(txtBoxSensorOutRating_slot1.Text.Trim)

                Dim scmRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "1").FirstOrDefault()
                ' The SCM row for the same slot decides the second ratio. When scm_physical_type
                ' is "20", the combo value is divided by the item's output rating, so 200 and 5
                ' give 40.
                If scmRow("scm_physical_type").ToString = "20" Then
                    _magnelab_ratio_slot1 = Convert.ToDouble(comboSCMConfig_slot1.Text.Trim()) / Convert.ToDouble(row("magnelab_output_rating").ToString().Trim())
                Else
                    ' Any other physical type gets a ratio of exactly 1.0.
                    _magnelab_ratio_slot1 = 1.0
                End If
            End If

        End If

        ' Slot 2 repeats the slot 1 steps, using its own controls and fields.
        If comboSCMConfig_slot2.Visible Then
            Dim row As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "2" And column("application_type") <> 0).FirstOrDefault()

            If Not IsNothing(row) Then
                _sensorRatio_slot2 = Convert.ToDouble(txtBoxSensorInRating_slot2.Text.Trim()).ToString() / Convert.ToDouble(txtBoxSensorOutRating_slot2.Text.Trim)

                Dim scmRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "2").FirstOrDefault()
                If scmRow("scm_physical_type").ToString = "20" Then
                    _magnelab_ratio_slot2 = Convert.ToDouble(comboSCMConfig_slot2.Text.Trim()) / Convert.ToDouble(row("magnelab_output_rating").ToString().Trim())
                Else
                    _magnelab_ratio_slot2 = 1.0
                End If
            End If

        End If

        ' Slot 3 repeats the same steps with its own controls and fields.
        If comboSCMConfig_slot3.Visible Then
            Dim row As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "3" And column("application_type") <> 0).FirstOrDefault()

            If Not IsNothing(row) Then
                _sensorRatio_slot3 = Convert.ToDouble(txtBoxSensorInRating_slot3.Text.Trim()).ToString() / Convert.ToDouble(txtBoxSensorOutRating_slot3.Text.Trim)

                Dim scmRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "3").FirstOrDefault()
                If scmRow("scm_physical_type").ToString = "20" Then
                    _magnelab_ratio_slot3 = Convert.ToDouble(comboSCMConfig_slot3.Text.Trim()) / Convert.ToDouble(row("magnelab_output_rating").ToString().Trim())
                Else
                    _magnelab_ratio_slot3 = 1.0
                End If
            End If


        End If

        ' Slot 4 repeats the same steps, and only runs while its configuration combo is visible.
        If comboSCMConfig_slot4.Visible Then
            Dim row As DataRow = _dtChannelItems.Rows.Cast(Of Object).Where(Function(column) column("slot") = "4" And column("application_type") <> 0).FirstOrDefault()

            If Not IsNothing(row) Then
                _sensorRatio_slot4 = Convert.ToDouble(txtBoxSensorInRating_slot4.Text.Trim()).ToString() / Convert.ToDouble(txtBoxSensorOutRating_slot4.Text.Trim)

                Dim scmRow As DataRow = _dtSCMOnChannel.Rows.Cast(Of Object).Where(Function(column) column("slot") = "4").FirstOrDefault()
                If scmRow("scm_physical_type").ToString = "20" Then
                    _magnelab_ratio_slot4 = Convert.ToDouble(comboSCMConfig_slot4.Text.Trim()) / Convert.ToDouble(row("magnelab_output_rating").ToString().Trim())
                Else
                    _magnelab_ratio_slot4 = 1.0
                End If
            End If

        End If
    End Sub

#End Region

End Class
