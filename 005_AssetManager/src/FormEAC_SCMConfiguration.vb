' Declares the controls and private state of a form partial class built on BelmemexForm; it holds
' no logic of its own. Most controls come in sets suffixed _slot1 to _slot4, and the per-slot
' ratio fields follow the same four-slot scheme. The remaining fields hold ADO.NET tables,
' identifiers and flags that start at their type defaults until something assigns them.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports belmemex.entities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FormEAC_SCMConfiguration
    Inherits Global.belmemex.util.BelmemexForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls, and assigning a new control to one
    ''' of these fields moves those handlers onto the new instance.
    ''' </summary>
    Friend WithEvents lblSCMConfigurationPreText_slot4 As Label
    ''' <summary>
    ''' The out-rating panel and text box are declared only for slot 2, unlike the in-rating
    ''' controls, which exist for all four slots.
    ''' </summary>
    Friend WithEvents pnlTxtBoxSensorOutRating_slot2 As Panel
    Friend WithEvents txtBoxSensorOutRating_slot2 As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Panel35 As Panel
    Friend WithEvents lblMissingCurrents_slot3 As Label
    Friend WithEvents txtBoxSensorInRating_slot4 As TextBox
    Friend WithEvents Panel34 As Panel
    Friend WithEvents Label28 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents txtBoxSensorInRating_slot2 As TextBox
    Friend WithEvents Panel33 As Panel
    Friend WithEvents lblPhaseAngle_slot1 As Label
    Friend WithEvents txtBoxSensorInRating_slot1 As TextBox
    Friend WithEvents Panel32 As Panel
    Friend WithEvents lblPhaseAngle_slot2 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Panel31 As Panel
    Friend WithEvents lblPhaseAngle_slot4 As Label
    Friend WithEvents lblPhaseConfig_slot3 As Label
    Friend WithEvents Panel30 As Panel
    Friend WithEvents lblPhaseAngle_slot3 As Label
    Friend WithEvents lblPhaseConfig_slot4 As Label
    Friend WithEvents Panel29 As Panel
    Friend WithEvents Label23 As Label
    Friend WithEvents lblPhaseConfig_slot2 As Label
    Friend WithEvents Panel28 As Panel
    Friend WithEvents lblPhaseConfig_slot1 As Label
    Friend WithEvents Panel26 As Panel
    Friend WithEvents Panel25 As Panel
    Friend WithEvents Panel24 As Panel
    ''' <summary>
    ''' The in-rating panels are declared for slots 1 to 4, matching the four in-rating text boxes.
    ''' </summary>
    Friend WithEvents pnlTxtBoxSensorInRating_slot1 As Panel
    Friend WithEvents pnlTxtBoxSensorInRating_slot2 As Panel
    Friend WithEvents pnlTxtBoxSensorInRating_slot4 As Panel
    Friend WithEvents pnlTxtBoxSensorInRating_slot3 As Panel
    Friend WithEvents txtBoxSensorInRating_slot3 As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Button9 As Button
    Friend WithEvents lblPhaseSequence_slot3 As Label
    Friend WithEvents lblMissingCurrents_slot4 As Label
    Friend WithEvents lblMissingCurrents_slot2 As Label
    Friend WithEvents lblPhaseSequence_slot4 As Label
    Friend WithEvents lblMissingCurrents_slot1 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents lblPhaseSequence_slot2 As Label
    Friend WithEvents Panel27 As Panel
    Friend WithEvents lblPhaseSequence_slot1 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Button10 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents Panel44 As Panel
    Friend WithEvents Panel43 As Panel
    Friend WithEvents Panel42 As Panel
    Friend WithEvents Panel41 As Panel
    Friend WithEvents Panel40 As Panel
    Friend WithEvents Panel39 As Panel
    Friend WithEvents Panel38 As Panel
    Friend WithEvents Panel37 As Panel
    Friend WithEvents Panel36 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label12 As Label
    ''' <summary>
    ''' Pre-text labels are declared for slots 1 and 4, while post-text labels are declared for all
    ''' four slots.
    ''' </summary>
    Friend WithEvents lblSCMConfigurationPreText_slot1 As Label
    Friend WithEvents lblSCMConfigurationPostText_slot1 As Label
    Friend WithEvents lblSCMConfigurationPostText_slot3 As Label
    Friend WithEvents lblSCMConfigurationPostText_slot2 As Label
    Friend WithEvents lblSCMConfigurationPostText_slot4 As Label
    Friend WithEvents Button19 As Button
    Friend WithEvents pnlTrio_title As Panel
    ''' <summary>
    ''' Trio labels are declared for slots 2 to 4, while trio panels exist for slots 1 to 4.
    ''' </summary>
    Friend WithEvents lblTrio As Label
    Friend WithEvents pnlTrio_slot1 As Panel
    Friend WithEvents pnlTrio_slot2 As Panel
    Friend WithEvents lblTrio_slot2 As Label
    Friend WithEvents pnlTrio_slot3 As Panel
    Friend WithEvents lblTrio_slot3 As Label
    Friend WithEvents pnlTrio_slot4 As Panel
    Friend WithEvents lblTrio_slot4 As Label

    ''' <summary>
    ''' _pdl and _ui are typed Object, so their members can only be reached through late binding or
    ''' a cast.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _pdl As Object
    Private _ui As Object

    ''' <summary>
    ''' The DataSet and the DataTables are Nothing until assigned, so reading rows or columns before
    ''' then raises NullReferenceException.
    ''' </summary>
    Private _dtSCMOnChannel As DataTable
    Private _scmConfigDS As DataSet
    Private _dtDroplist As DataTable
    Private _dtChannelItems As DataTable
    Private _dtSCMNumDataConfig As DataTable
    Private _dtChannelNumData As DataTable
    Private _dtListValues As DataTable

    Private _channelUUID As String

    ''' <summary>
    ''' These Doubles default to 0.0, so dividing by one before it is set gives Infinity or NaN (for
    ''' example 5 / 0.0 = Infinity) rather than an exception.
    ''' </summary>
    Private _magnelab_ratio_slot1 As Double
    Private _magnelab_ratio_slot2 As Double
    Private _magnelab_ratio_slot3 As Double
    Private _magnelab_ratio_slot4 As Double

    ''' <summary>
    ''' The string ratios start as Nothing, so parsing or comparing them needs a null check until
    ''' they are set.
    ''' </summary>
    Private _sensorRatio_slot1 As String
    Private _sensorRatio_slot2 As String
    Private _sensorRatio_slot3 As String
    Private _sensorRatio_slot4 As String

    ''' <summary>
    ''' These Booleans all start False.
    ''' </summary>
    Private _formInitialized As Boolean
    Private _assemblyLocation As String
    Private _correctTestSetupData As Boolean

    ''' <summary>
    ''' The UUID and site strings start as Nothing until assigned.
    ''' </summary>
    Private _eacUUID As String
    Private _AssetUUID As String
    Private _AssetOrgSite As String
    Private _driveEnabled As Boolean
    ''' <summary>
    ''' _parentObject is typed Object, so any use of its members needs late binding or a cast.
    ''' </summary>
    Private _parentObject As Object
End Class
