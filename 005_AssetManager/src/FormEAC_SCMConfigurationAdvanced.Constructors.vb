' Two constructors set up the advanced SCM configuration form, and init completes it. The first
' constructor takes a channel, EAC, asset and drive context plus an optional parent form. The
' second takes a test-history entry: it sets _showFormFromTestHistory and adds the test name,
' queue type and event time to the title. Both constructors call AcceptChanges on the given
' DataSet before storing it. init registers the form with AzureBus and only then sets
' _formInitialized.
Imports belmemex.eac
Imports belmemex.entities.broker

Partial Public Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm


#Region "CONSTUCTOR"
    Public Sub New(ByRef reference_objects As ReferenceObjects, ByVal channel_uuid As String, ByVal scm_config_dataset As DataSet, ByVal eac_uuid As String, ByVal correct_test_setup_data As Boolean, ByVal asset_uuid As String, ByVal asset_org_site As String, ByVal has_drive As Boolean, Optional ByRef parent_form As Object = Nothing)
        MyBase.New(reference_objects, True)


        Try

            ' This call is required by the Windows Form Designer.
            _refs = reference_objects
            InitializeComponent()

            'begin building
            Me.Cursor = Cursors.WaitCursor
            ' The wait cursor is shown while the form is built. Only the Catch block sets the
            ' cursor back to the default.
            Application.UseWaitCursor = True
            UseWaitCursor = True
            ' DoEvents lets pending messages run so the wait cursor appears before the remaining
            ' setup.
            Application.DoEvents()

            'initialization
            _pdl = reference_objects.Pdo
            _ui = reference_objects.UI

            'save info from form start
            _channelUUID = channel_uuid
            _eacUUID = eac_uuid
            _scmConfigDS = scm_config_dataset
            ' AcceptChanges marks every row as unchanged, so later row states reflect only edits
            ' made on this form. The caller's DataSet is the same object, so it is affected too.
            _scmConfigDS.AcceptChanges()
            _correctTestSetupData = correct_test_setup_data
            _AssetUUID = asset_uuid
            _AssetOrgSite = asset_org_site
            _driveEnabled = has_drive
            'setup parent
            _parentObject = parent_form

            'finish
            BringToFront()

        Catch ex As Exception
            Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()

            ' Any construction error is shown as the full exception text, and the form is left
            ' partly initialised.
            MessageBox.Show(ex.ToString)

        End Try

    End Sub

    Public Sub New(ByRef reference_objects As ReferenceObjects, ByVal scm_config_dataset As DataSet, ByVal asset_uuid As String, ByVal gmt_event As String, ByVal test_name As String, ByVal eam_test_queue_type As String)
        MyBase.New(reference_objects, True)
        Try

            ' This call is required by the Windows Form Designer.
            _refs = reference_objects
            ' _pdl is set before InitializeComponent because the title line below reads
            ' _pdl.TimeZone.
            _pdl = reference_objects.Pdo
            _showFormFromTestHistory = True
            InitializeComponent()

            'begin building
            Me.Cursor = Cursors.WaitCursor
            Application.UseWaitCursor = True
            UseWaitCursor = True
            Application.DoEvents()

            ' For example, a designer title "X", test "T" and queue type "Q" give "X - T [Q] - "
            ' followed by the event time converted with the pdl time zone.
            Text = Text + " - " + test_name + " [" + eam_test_queue_type + "] - " + Global.belmemex.util.General.getDisplayTimeViaTZ(gmt_event, CType(_pdl.TimeZone, TimeZoneInfo))

            'save info from form start
            _scmConfigDS = scm_config_dataset
            _scmConfigDS.AcceptChanges()
            _AssetUUID = asset_uuid

            'finish
            BringToFront()

        Catch ex As Exception
            Cursor = Cursors.Default
            Application.UseWaitCursor = False
            Application.DoEvents()

            MessageBox.Show(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' This property is write-only, so the assembly location can be set from outside but not read
    ''' back.
    ''' </summary>
    Public WriteOnly Property setAssemblyLocationRef As String
        Set(value As String)
            _assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Each slot from 1 to 4 has a flag for each of its four combo boxes. All flags start False.
    ''' </summary>
    Private _builtPhaseConfigCombo_slot1 As Boolean = False
    Private _builtPhaseAngleCombo_slot1 As Boolean = False
    Private _builtPhaseSequenceCombo_slot1 As Boolean = False
    Private _builtMissingCurrentsCombo_slot1 As Boolean = False

    Private _builtPhaseConfigCombo_slot2 As Boolean = False
    Private _builtPhaseAngleCombo_slot2 As Boolean = False
    Private _builtPhaseSequenceCombo_slot2 As Boolean = False
    Private _builtMissingCurrentsCombo_slot2 As Boolean = False

    Private _builtPhaseConfigCombo_slot3 As Boolean = False
    Private _builtPhaseAngleCombo_slot3 As Boolean = False
    Private _builtPhaseSequenceCombo_slot3 As Boolean = False
    Private _builtMissingCurrentsCombo_slot3 As Boolean = False

    Private _builtPhaseConfigCombo_slot4 As Boolean = False
    Private _builtPhaseAngleCombo_slot4 As Boolean = False
    Private _builtPhaseSequenceCombo_slot4 As Boolean = False
    Private _builtMissingCurrentsCombo_slot4 As Boolean = False

    ''' <summary>
    ''' Each slot's ratio starts at 1 until it is assigned elsewhere.
    ''' </summary>
    Private _magnelab_ratio_slot1 As Double = 1
    Private _magnelab_ratio_slot2 As Double = 1
    Private _magnelab_ratio_slot3 As Double = 1
    Private _magnelab_ratio_slot4 As Double = 1

    Private _finishedBuildingEntireForm As Boolean = False
    Private _correctTestSetupData As Boolean = False
    ''' <summary>
    ''' A fixed list of three string codes.
    ''' </summary>
    Private _physicalTypesList As New List(Of String) From {"10", "40", "41"}
    Private slotCombos As New List(Of List(Of System.Windows.Forms.ComboBox))
    Private _showFormFromTestHistory As Boolean = False
#End Region


    Public Sub init(Optional is_initial_start As Boolean = False)

        Try


            AzureBus.AddObjectToParentList(Me)

            ' The flag is set only after registration succeeds. If AddObjectToParentList throws,
            ' this line is skipped and the error is displayed instead.
            _formInitialized = True


        Catch ex As Exception
            DisplayError(ex, "error loading azure")
        End Try

    End Sub


End Class
