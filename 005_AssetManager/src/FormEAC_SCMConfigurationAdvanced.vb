' Declares the state of a designer-attributed partial form class: Friend WithEvents control fields
' for four numbered slots, plus buttons, a filter combo box and a trigger-duration text box, and
' private fields holding data sets, data tables, per-slot channel lists, identifiers and flags.
' Because the controls are WithEvents, any Handles clause in the class binds to whichever control
' instance is currently assigned to the field.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports DAL = BELMEMEXLegacyDataLayer.LegacyDataAccess
Imports DIL = BELMEMEXLegacyDataLayer.BELMEMEXLegacyBLL
Imports CT = PublicEnums.ColumnTypes
Imports LDAC = PublicConstants.LegacyDataTableColumnNames.ChannelCustom
Imports LDC = PublicConstants.LegacyDataTableColumnNames.Channels
Imports LDCC = PublicConstants.LegacyDataTableColumnNames.CustomerContacts
Imports LDCS = PublicConstants.LegacyDataTableColumnNames.CollectionSets
Imports LDINF = PublicConstants.LegacyDataTableColumnNames.AssetInfo
Imports LDLD = PublicConstants.LegacyDataTableColumnNames.Location
Imports LDL = PublicConstants.LegacyDataTableColumnNames.Lines
Imports LDO = PublicConstants.LegacyDataTableColumnNames.Organization
Imports LDSNSR = PublicConstants.LegacyDataTableColumnNames.SensorCustom
Imports CONS = PublicConstants
Imports PEnum = PublicEnums
Imports BelteDor
Imports Util

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormEAC_SCMConfigurationAdvanced
    Inherits Global.belmemex.util.BelmemexForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button16 As Button
    ''' <summary>
    ''' Swap-channel controls come as a panel, combo box and label for each of slots 1 to 4,
    ''' declared in the order 4, 1, 2, 3, so match controls by name rather than by position.
    ''' </summary>
    Friend WithEvents pnlComboSwapChannel_slot4 As Panel
    Friend WithEvents comboSwapChannel_slot4 As ComboBox
    Friend WithEvents Label42 As Label
    Friend WithEvents pnlComboSwapChannel_slot1 As Panel
    Friend WithEvents comboSwapChannel_slot1 As ComboBox
    Friend WithEvents Label44 As Label
    Friend WithEvents Panel37 As Panel
    Friend WithEvents lblSwapChannel As Label
    Friend WithEvents pnlComboSwapChannel_slot2 As Panel
    Friend WithEvents comboSwapChannel_slot2 As ComboBox
    Friend WithEvents Label49 As Label
    Friend WithEvents pnlComboSwapChannel_slot3 As Panel
    Friend WithEvents comboSwapChannel_slot3 As ComboBox
    Friend WithEvents Label51 As Label
    Friend WithEvents Button17 As Button
    ''' <summary>
    ''' RevPS controls follow the same panel, combo box and label pattern per slot, again declared
    ''' in the order 4, 1, 2, 3.
    ''' </summary>
    Friend WithEvents pnlComboRevPS_slot4 As Panel
    Friend WithEvents comboRevPS_slot4 As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents pnlComboRevPS_slot1 As Panel
    Friend WithEvents comboRevPS_slot1 As ComboBox
    Friend WithEvents Label47 As Label
    Friend WithEvents Panel43 As Panel
    Friend WithEvents Label56 As Label
    Friend WithEvents pnlComboRevPS_slot2 As Panel
    Friend WithEvents comboRevPS_slot2 As ComboBox
    Friend WithEvents Label57 As Label
    Friend WithEvents pnlComboRevPS_slot3 As Panel
    Friend WithEvents comboRevPS_slot3 As ComboBox
    Friend WithEvents Label73 As Label
    Friend WithEvents Button18 As Button
    Friend WithEvents comboEAMFilter As ComboBox
    Friend WithEvents tbTriggerDuration As TextBox
    Friend WithEvents lblTriggerDuration As Label
    ''' <summary>
    ''' Despite the lbl prefix, the test-section and application-type fields are ComboBox controls,
    ''' one per slot.
    ''' </summary>
    Friend WithEvents lblTestSection_slot2 As ComboBox
    Friend WithEvents lblTestSection_slot1 As ComboBox
    Friend WithEvents lblTestSection_slot4 As ComboBox
    Friend WithEvents lblTestSection_slot3 As ComboBox
    Friend WithEvents lblApplicationType_slot4 As ComboBox
    Friend WithEvents lblApplicationType_slot2 As ComboBox
    Friend WithEvents lblApplicationType_slot1 As ComboBox
    Friend WithEvents lblApplicationType_slot3 As ComboBox
    Friend WithEvents Button19 As Button

    ''' <summary>
    ''' _pdl, _ui and _parentObject are typed as Object, so any member use on them needs a cast or
    ''' late binding.
    ''' </summary>
    Private _pdl As Object
    Private _ui As Object
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' _scmConfigDS and the DataTable fields below are separate references, and a DataTable can
    ''' belong to at most one DataSet at a time.
    ''' </summary>
    Private _scmConfigDS As DataSet
    Private _dtDroplist As DataTable
    Private _dtChannelItems As DataTable
    Private _dtSCMNumDataConfig As DataTable
    Private _dtChannelNumData As DataTable
    Private _dtListValues As DataTable
    Private _dtCalc As DataTable
    Private _dtSCMSetupConfig As DataTable
    Private _dtSCMCorrections As DataTable
    Private _dtSCMSetupListValues As DataTable
    Private _dtEAMInfo As DataTable
    Private _dtEAMListValues As DataTable
    Private _dtSCMOnChannel As DataTable
    Private _AssetOrgSite As String
    Private _AssetUUID As String
    Private _driveEnabled As Boolean
    ''' <summary>
    ''' There is one integer list per slot, 1 to 4, and each is Nothing until assigned.
    ''' </summary>
    Private _slot1ChannelsList As List(Of Integer)
    Private _slot2ChannelsList As List(Of Integer)
    Private _slot3ChannelsList As List(Of Integer)
    Private _slot4ChannelsList As List(Of Integer)
    Private _channelUUID As String
    ''' <summary>
    ''' Both _formInitialized and _driveEnabled start as False until code sets them.
    ''' </summary>
    Private _formInitialized As Boolean
    Private _assemblyLocation As String
    Private _eacUUID As String

    ''' <summary>
    ''' These two DataSets, like every reference field here, hold Nothing until assigned.
    ''' </summary>
    Private _dsTestSections As DataSet
    Private _dsApplicationTypes As DataSet

    Private _parentObject As Object
End Class
