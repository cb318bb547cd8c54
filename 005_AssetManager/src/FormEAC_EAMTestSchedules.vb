' Declares the controls and per-instance state of a Windows Forms dialog, and releases its
' component container on disposal. Power, eccentricity, rotor evaluation and demodulation each get
' a test-interval combo, a save-interval combo, a clear-date button, a configuration DataRow and
' an integer index. Other fields hold identifier strings, datasets and an initialization flag.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports belmemex.eac
Imports belmemex.scm
Imports Util
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormEAC_EAMTestSchedules
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form's Dispose run even if releasing the component container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose, not from a finalizer, and is
            ' Nothing when no component was registered with it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls.
    ''' </summary>
    Friend WithEvents comboAlert_Demod As ComboBox
    Friend WithEvents comboTestInterval_Eccen As ComboBox
    Friend WithEvents comboSaveInterval_Eccen As ComboBox
    Friend WithEvents comboSaveInterval_Power As ComboBox
    Friend WithEvents comboTestInterval_Power As ComboBox
    Friend WithEvents comboTestInterval_RotorEval As ComboBox
    Friend WithEvents comboSaveInterval_RotorEval As ComboBox
    Friend WithEvents comboSaveInterval_Demod As ComboBox
    Friend WithEvents comboTestInterval_Demod As ComboBox
    Friend WithEvents btnClearDate_Eccen As Button
    Friend WithEvents btnClearDate_Demod As Button
    Friend WithEvents btnClearDate_RotorEval As Button
    Friend WithEvents btnClearDate_power As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents setAutoPreTriggerCB As CheckBox

    ''' <summary>
    ''' Declared as Object, so member calls on these fields are bound late, at run time.
    ''' </summary>
    Dim _pdl As Object
    Dim _ui As Object

    Dim _eacUUID As String

    Dim _powerConfigDR As DataRow
    Dim _eccenConfigDR As DataRow
    Dim _rotorEvalConfigDR As DataRow
    Dim _demodConfigDR As DataRow

    Dim _powerIndex As Integer
    Dim _eccenIndex As Integer
    Dim _rotorEvalIndex As Integer
    Dim _demodIndex As Integer

    Dim _existingSchedDS As DataSet

    Dim _refs As ReferenceObjects

    Dim _formInitialized As Boolean
    Dim _segmentUUID As String
    Dim _eamUUID As String
    Dim _belmemexAsTypeID As String

    Dim _segmentConnInfoDS As DataSet
    Dim _channelItemsDS As DataSet

End Class
