Imports System.Math
Imports System.Data.SqlClient
Imports ZenroLin
Imports System.ComponentModel

#Region "imports FarPoint.Win & C1.Win"
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports C1.Win.C1Chart
#End Region

Imports belmemex.util

Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits System.Windows.Forms.Form
    Implements ZenroLin.Simplified.IFormStackable

    Private Const DEFAULT_RESOLUTION As Integer = 3

    ''' <summary>
    ''' Field initializers run once when the form is created. A language switch made while the form
    ''' is open does not change these strings.
    ''' </summary>
    Private NONETAKEN As String = MultiLang.Translate("none taken")
    Private OHMS As String = MultiLang.Translate("ohms")
    Private PauseIsOn As Boolean = True
    Private DataQuality As Integer 'data quality index of test
    Private _testSetup As ZenroLin.Mce.Test.BaseMceTestSetup
    Private _charting As Object 'chthandle
    Private _chGroup_Prm As Byte = 0
    Private _assetManager As Object 'iObjectMgr handle
    Private _assetOrgSite As String
    Private _assetUUID As String
    Private _assetName As String
    Private _severityName As String
    Private _healthLevelID As Integer
    Private _belmemexAssetSectionName As String
    Private _belmemexTechClassName As String
    Private _agentName As String
    Private _assetLocation As String
    ' Gather name plate data for test history
    Private _baselineDateTime As String 'Most recent baseline date time stamp
    Private _testDataTemplateDS As DataSet 'table that  holds plot information
    Private _piGMTDateTime As String 'Used in main form to reference the PI DateTime
    Private _piDisplayDateTime As String
    Private _gmtDateTime As String
    Private _displayDateTime As String
    Private _isBaseline As Boolean
    Private _baseLineTestDataSet As DataSet
    Private _belmemexAssetSectionId As Integer
    Private _testTypeId As Integer
    Private _baselineExists As Boolean
    Private _aaSettingsByAsset As DataSet
    Private _aaSettingsGlobal As DataSet
    Private _PIAAsettingsByAsset As DataSet
    Private _PIAAsettingsGlobal As DataSet
    Private _AA As Object 'cAssetAlarm.cAlarmChecker to handle AssetAlarming from TestPoint
    Private _exceptionDataSet As DataSet 'cContinuousPIReadings.ErrorDataSet from AA
    Private _overRangeDataSet As DataSet 'cContinuousPIReadings.OverRangeDatSet from AA
    Private _MCERun As IMCERun
    Private _eCaptureStatus As eCaptureStatus
    Private _eDataQuality As eDataQuality
    Private _calValue() As Single 'will hold user defined calibrate vals, index 0 not used
    Private _scaleFactor As Single
    Private _actualScale As String
    Private _initialScale As String
    Private _allowSave As Boolean
    Private _piAllowSave As Boolean
    Private _testDone As Boolean
    Private _testStarted As Boolean 'indicates if initial read is needed
    Private _userStopTest As Boolean 'test alarm dialog will set if stop is needed (can bem triggered by sounding, R, or indexing)
    Private _inTest As Boolean 'form level flag set to true when readings are active and mce is scanning, used by business 
    '                   layer to know if can send a stop, false also if readings are halted externally and reset required
    Private _testTypes() As String
    Private _testAtLoc() As String
    Private _leadVals(,) As Integer
    Private _lowVoltOn As Boolean 'low volt ramp data is valid
    Private _UnitID As Integer
    'Following used to store ramping data 
    Private _ResisVals(2) As Single
    Private _IndVals(2) As Single
    Private _Res As Single
    Private _CorrRes As Single
    Private _Cap As Single
    Private _AveInd As Single
    Private _ResImbl As Single
    Private _IndImbl As Single
    Private _CorrRes12 As Single
    ' Used to store data status and LC status
    Private _ResDataStatus As Integer
    Private _CorrResDataStatus As Integer
    Private _CapDataStatus As Integer
    ''' <summary>
    ''' Same three entries as _ResisVals and _IndVals. Each status lines up by index with its
    ''' reading.
    ''' </summary>
    Private _ResValsDataStatus(2) As Integer
    Private _IndValsDataStatus(2) As Integer
    Private _AveIndDataStatus As Integer
    Private _ResImblDataStatus As Integer
    Private _IndImblDataStatus As Integer
    Private _CorrRes12DataStatus As Integer
    Private _AveIndLCStatus As Integer
    Private _ResImblLCStatus As Integer
    Private _IndImblLCStatus As Integer
    ' Following all added to pass data to RfCalc
    Private _belmemexMlocTypeID_Res As Integer
    Private _belmemexMlocTypeID_CorrRes As Integer
    Private _belmemexMlocTypeID_Cap As Integer
    ''' <summary>
    ''' Indices 0 to 2 match _ResisVals and _IndVals. The over range IDs below follow the same
    ''' layout.
    ''' </summary>
    Private _belmemexMlocTypeID_ResPHtoPH(2) As Integer
    Private _belmemexMlocTypeID_IndPHtoPH(2) As Integer
    Private _belmemexMlocTypeID_AveInd As Integer
    Private _belmemexMlocTypeID_ResImbl As Integer
    Private _belmemexMlocTypeID_IndImbl As Integer
    Private _belmemexMlocTypeID_CorrRes12 As Integer
    'These are added to handle the over range variables
    Private _belmemexMlocOverID_Res As Integer
    Private _belmemexMlocOverID_CorrRes As Integer
    Private _belmemexMlocOverID_Cap As Integer
    Private _belmemexMlocOverID_ResPHtoPH(2) As Integer
    Private _belmemexMlocOverID_IndPHtoPH(2) As Integer
    Private _belmemexMlocOverID_AveInd As Integer
    Private _belmemexMlocOverID_ResImbl As Integer
    Private _belmemexMlocOverID_IndImbl As Integer
    Private _belmemexMlocOverID_CorrRes12 As Integer
    'these beed stored now to allow rampinfo to be added by calRamciExt
    Private _chargeTime As Integer
    Private _ambTemp As Single
    Private _testFreq As Integer
    Private _doResImb As Boolean
    Private _resImbLoc As Integer
    Private _doIndImb As Boolean
    Private _indImbLoc As Integer
    Private _doPITest As Boolean 'Always added do PI for right now.
    Private _doCorrPhToPh As Boolean
    Private _resCorrLoc As Integer
    Private _doIndAve As Boolean
    ' Used for Continuous Reads
    Private _OverRangeVal As Single 'Data that exceed its over range
    Private _OverRangePlotValue As Single
    ''' <summary>
    ''' No bounds are given here, so it stays Nothing until it is sized before use.
    ''' </summary>
    Private _TestResults(,) As Single
    Private _MaxTests As Integer 'Used as a counter in Continuous MCE Mode
    ''' <summary>
    ''' Shared, so every open StandardTestForm reads and writes the same count.
    ''' </summary>
    Private Shared _TestsCompleted As Integer
    Private _TestForHVReading As Integer 'Used as a flag variable to check if master test was run
    ' The following are used to store the PI/DA based calculations
    Private _FinalPolarIndex As String
    Private _FinalDARatio As String
    Private _PIDataStatus As DataStatus
    Private _DADataStatus As DataStatus
    Private _PILCStatus As DataLCStatus
    Private _DALCStatus As DataLCStatus
    Private _PIBaselineDateTime As String 'Most recent baseline date time stamp for PI
    Private _PIIsBaseline As Boolean
    Private _PIBaseLineExists As Boolean
    Private _PIInReadResistance As Boolean
    Private _PIAvgStarted As Boolean
    Private _PIAvgCount As Integer
    Private _PITestDataDS As DataSet
    Private _PITestDataTemplateDS As DataSet
    ' Following are added for PI/DA calculations
    Private _PIMCENotRespond As Boolean
    Private _belmemexMlocTypeID_DA As Integer 'This holds belmemexMlocTypeID_ for the DA
    Private _belmemexMlocTypeID_PI As Integer 'this holds belmemexMlocTypeID_ for the PI
    Private _doAutoTest As Boolean 'This flag is used to indicate we want to be running auto-test
    Private _asDBSite As String ' used in AUTOTEST SAVE
    Private _asDBId As String ' used in AUTOTEST SAVE
    Private _asTypeCode As String ' used in AUTOTEST SAVE
    ' Flags for SQL changes
    Private _IsIndexTrans As Boolean = True
    Private _IndexDisplayColor As Integer
    Private _isRatioTrans As Boolean = True
    Private _ratioDisplayColor As Integer
    Private _dsChart As DataSet
    Private _lowLimitEnabled As Boolean
    Private _defLowLimResis As Single
    Private _lowLimitError As Boolean
    Private _autoTestButton As Boolean
    Private _testLocID As Integer
    Private _belmemexAssetTypeId As Integer
    ''' <summary>
    ''' Upper bound 2 gives three flags, indices 0 to 2.
    ''' </summary>
    Private _WhatToSave(2) As Boolean
    Private _IsSaved As Boolean
    Private _PIDAIsSaved As Boolean
    Private _InShowDiagComp As Boolean
    Private _sectionType As MotorSectionType
    Private _selectedVoltage As Integer
    Private _gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Starts True and is only exposed read-only through LoadStatus.
    ''' </summary>
    Private _LoadStatus As Boolean = True
    Private _isLoaded As Boolean = False
    Private _logTestCompleted As Boolean = True
    Private _continuousReadMode As eContinuousReadMode
    Private _rtgDisplayRowIndex As Integer = 0
    ''' <summary>
    ''' Each form gets its own checker, so low limit buffering is never shared between open test
    ''' forms.
    ''' </summary>
    Private _limitChecker As MceBufferedLowLimitChecker = New MceBufferedLowLimitChecker

    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents BtnExit As System.Windows.Forms.Button
    Friend WithEvents tboxTemp As System.Windows.Forms.TextBox
    Friend WithEvents cboxVoltage As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents gbVoltage As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents gbTemp As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RTGTimer As System.Windows.Forms.Timer
    Private WithEvents imageList1 As System.Windows.Forms.ImageList
    Private references As ReferenceObjects
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents lblTestProgress As System.Windows.Forms.Label
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents DataGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents DataGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ButtonStop As System.Windows.Forms.Button
    Friend WithEvents TestText As System.Windows.Forms.ListBox
    Friend WithEvents Chart As C1.Win.C1Chart.C1Chart
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents tmrTestTime As System.Windows.Forms.Timer
    Friend WithEvents tmrAutoButton As System.Windows.Forms.Timer
    Friend WithEvents lblIndvTests As System.Windows.Forms.Label
    Friend WithEvents lblTotalTest As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button

    Private isAnalystView As Boolean = False

    Private _testButton As System.Windows.Forms.Button
    Private _upButton As System.Windows.Forms.Button
    Private _downButton As System.Windows.Forms.Button
    Private _retestButton As System.Windows.Forms.Button
    Private _stopButton As System.Windows.Forms.Button

    Public Event TestStatusChanged As TestStatusChangedEventHandler

    Private _megResult As Single
    Private _megTime As Integer = 0
    Private _elapsedRTGTestTimeSeconds As Integer = 0
    Private _readMode As eContinuousReadMode

    ''' <summary>
    ''' These tick fields are Shared, so two open test forms would share one tick count, capture
    ''' status and bad read count.
    ''' </summary>
    Private Shared _tickCount As Integer = 1
    Private Shared _tickExecutionStatus As eCaptureStatus = eCaptureStatus.Success
    Private Shared _tickBadReadCount As Integer = 0

    Private ReadOnly Property TestSetupDS() As DataSet
        Get
            ' The setup is held as BaseMceTestSetup but the data set lives on
            ' AbstractBaseTestSetup, so it is cast back on every read.
            Return CType(_testSetup, ZenroLin.AbstractBaseTestSetup).TestSetupDS
        End Get
    End Property

    Public ReadOnly Property LoadStatus() As Boolean
        Get
            Return _LoadStatus
        End Get
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The form is tracked by its hash code and the Mce selection group each time it gains
        ' focus.
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Mce.name
    End Sub

    ''' <summary>
    ''' A close only gets past this point once the test data is saved or the user declines the save.
    ''' If the save is not yet done and the user may be asked, the user chooses. Otherwise, for an
    ''' auto-test or when _allowSave is False, SaveTest runs with no prompt. A failed save cancels
    ''' the close in both paths.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not _IsSaved Then
            If _allowSave And Not _doAutoTest Then
                Dim s As System.Windows.Forms.DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If s = System.Windows.Forms.DialogResult.Yes Then
                    If Not SaveTest() Then
                        ' The form stays open after a failed save so the data is not lost. The
                        ' Return also skips the health level selection.
                        e.Cancel = True
                        Return
                    End If
                    ' Health level selection follows only a successful save that the user agreed
                    ' to. The silent save path never shows it. Answering No lets the form close
                    ' unsaved.
                    ShowHealthLevelSelection()
                End If
            Else
                If Not SaveTest() Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    Private ReadOnly Property UI() As Object
        Get
            Return references.UI
        End Get
    End Property

    Private ReadOnly Property pdo() As Object
        Get
            Return references.Pdo
        End Get
    End Property

    Private ReadOnly Property AssemblyLocation() As String
        Get
            Return references.Location
        End Get
    End Property

    Public Sub New(ByVal referenceObject As ReferenceObjects, ByVal testSetup As ZenroLin.ITestSetup)
        ' CType fails with an InvalidCastException here if the setup is not a BaseMceTestSetup. A
        ' Nothing setup passes through, and TestSetupDS then fails on first use.
        _testSetup = CType(testSetup, ZenroLin.Mce.Test.BaseMceTestSetup)
        ' UI, pdo and AssemblyLocation all read through references. They throw a
        ' NullReferenceException until this is assigned, so it is set before InitializeComponent.
        references = referenceObject
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose. On the finalizer path, disposing is
        ' False and managed objects are left alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class

End Namespace
