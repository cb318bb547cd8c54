' Picks and runs tester startup based on the tester's technology and the application mode.
' MSeriesTechInitializer reads the serial ID through the late-bound "MCIRunM" component and
' compares it with the DSS serial number. Only when the tester is found and matches, or the app is
' internal, does it run TesterStartup and add the battery monitor. PreMSeriesTechInitializer runs
' TesterStartup first and then compares Z numbers. TesterInitializerFactory picks one of the two
' from IsMSeries and wraps it in a mode initializer chosen by AppMode. The results reach callers
' only through the TesterFound and TesterMatch flags on IUI.
Imports belmemex.util

Namespace belmemex.ui
    Public Class MSeriesTechInitializer
        Implements ITechnologyInitializer
        ''' <summary>
        ''' Built in the constructor from the same UI, so every startup path in this class runs
        ''' against that UI.
        ''' </summary>
        Dim _testerStartup As TesterStartup
        ''' <summary>
        ''' Declared As Object, so calls such as SetupTesterSerialID are bound at run time and fail
        ''' only when they execute.
        ''' </summary>
        Dim _mcirunm As Object
        Dim _ui As IUI

        ''' <summary>
        ''' Both the UI and the "MCIRunM" component are required; either one missing throws, so a
        ''' constructed instance starts with both set.
        ''' </summary>
        Public Sub New(ByRef uiRef As IUI)
            If uiRef IsNot Nothing Then
                _ui = uiRef
            Else
                Throw New ArgumentNullException("UI cannot be null")
            End If
            Dim mcirunm As Object = _ui.GetComponentRef("MCIRunM")
            If mcirunm IsNot Nothing Then
                _mcirunm = mcirunm
            Else
                Throw New Exception("MCIRunM is null")
            End If
            _testerStartup = New TesterStartup(_ui)
        End Sub

        ''' <summary>
        ''' Only failure paths are written here: a missing component or any exception sets
        ''' TesterFound to False and tells the user. On success the flag is left as it was, or as
        ''' the component set it.
        ''' </summary>
        Public Sub GetSerialIdFromModularTester()
            Try
                If _mcirunm IsNot Nothing Then
                    _mcirunm.SetupTesterSerialID()
                Else
                    _ui.TesterFound = False
                End If

            Catch ex As Exception
                _ui.TesterFound = False
                Debug.DisplayError(ex, "Error communicating with the tester")
                MessageBox.Show(MultiLang.Translate("Error occurred in communicating with the tester"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        ''' <summary>
        ''' The serial ID must be read first, because TesterFound and SerialId are checked right
        ''' after.
        ''' </summary>
        Public Overridable Sub RunTesterInitialization(ByVal msReg As System.IO.MemoryStream) Implements ITechnologyInitializer.RunTesterInitialization
            GetSerialIdFromModularTester()
            If _ui.TesterFound Then
                ' Or, not OrElse, so SerialIdMatchesDssId always runs here and TesterMatch is
                ' refreshed even when IsInternal alone would pass.
                If SerialIdMatchesDssId() Or _ui.IsInternal() Then
                    _testerStartup.InitializeTester(msReg)
                    InitializeMonitor(_ui)
                End If
            End If

            ' Practice mode initializes even with no tester found; if the branch above also ran,
            ' InitializeTester is called twice.
            If _ui.IsPractice() Then
                _testerStartup.InitializeTester(msReg)
            End If
        End Sub


        ''' <summary>
        ''' Looks up the component again from the given UI. The monitor control is added only when
        ''' getandupdatebatterystatus(True) returns True, and it is docked along the bottom edge.
        ''' </summary>
        Public Sub InitializeMonitor(ByRef ui As IUI)
            Dim mcirunm As Object = ui.GetComponentRef("MCIRunM")
            If ui IsNot Nothing And mcirunm IsNot Nothing Then
                If mcirunm.getandupdatebatterystatus(True) = True Then
                    Dim testerBatteryMonitor As Object = mcirunm.getmodulartesterbatterymonitor

                    ui.GetUIControls().Add(testerBatteryMonitor)
                    'make it look nice
                    testerBatteryMonitor.dock = DockStyle.Bottom

                End If
            Else
                Throw New Exception("UI is null and therefore it is not possible to add the monitor")
            End If


        End Sub
        ''' <summary>
        ''' Any "*" in the serial ID counts as a match. Otherwise the strings must be equal: "1234"
        ''' against DSS "1234" matches, "1234" against "1235" does not. The result is stored in
        ''' TesterMatch and also returned.
        ''' </summary>
        Public Function SerialIdMatchesDssId() As Boolean Implements ITechnologyInitializer.SerialIdMatchesDssId
            If _ui.SerialId.Contains("*") Then
                _ui.TesterMatch = True
                Return True
            End If
            If _ui.SerialId = _ui.GetDssSerialNumber() Then
                _ui.TesterMatch = True
            Else
                _ui.TesterMatch = False
            End If
            Return _ui.TesterMatch
        End Function


        ''' <summary>
        ''' Replacing the component here affects later calls. Setting Nothing makes
        ''' GetSerialIdFromModularTester report TesterFound = False.
        ''' </summary>
        Public Property MCIRunMReference() As Object
            Get
                Return _mcirunm
            End Get
            Set(ByVal value As Object)
                _mcirunm = value
            End Set
        End Property



    End Class

    'This class will basically be the name that the class should be until the MCIRunM class is completely refactored
    Public Class PreMSeriesTechInitializer
        Implements ITechnologyInitializer
        Dim _ui As IUI
        Dim _testerStartup As TesterStartup
        Public Sub New(ByRef uiRef As IUI)
            If uiRef IsNot Nothing Then
                _ui = uiRef
                _testerStartup = New TesterStartup(_ui)
            Else
                Throw New ArgumentNullException("UI cannot be null")
            End If
        End Sub

        ''' <summary>
        ''' Initializes first, then decides the match. Only a found tester with MCE technology has
        ''' TesterMatch set: True when the DSS Z number equals ZNumber, and always True when
        ''' GetAppMode returns 6. In every other case TesterMatch keeps its earlier value.
        ''' </summary>
        Public Overridable Sub RunTesterInitialization(ByVal msReg As System.IO.MemoryStream) Implements ITechnologyInitializer.RunTesterInitialization
            _testerStartup.InitializeTester(msReg)
            If _ui.TesterFound Then
                If _ui.ContainsMCETech() Then
                    Dim dssZnumber As Integer
                    dssZnumber = _ui.GetDssZNumber()
                    If dssZnumber = _ui.ZNumber Then
                        _ui.TesterMatch = True
                    Else
                        _ui.TesterMatch = False
                    End If
                    If _ui.GetAppMode() = 6 Then
                        _ui.TesterMatch = True
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets TesterMatch to True on equal Z numbers but never clears it, so an earlier True
        ''' survives a mismatch.
        ''' </summary>
        Public Function SerialIdMatchesDssId() As Boolean Implements ITechnologyInitializer.SerialIdMatchesDssId
            Dim dssZnumber As Integer

            dssZnumber = _ui.GetDssZNumber()
            If dssZnumber = _ui.ZNumber Then
                _ui.TesterMatch = True
            End If
        End Function

    End Class

    ''' <summary>
    ''' The technology initializer depends on IsMSeries and the mode initializer on AppMode. An
    ''' unknown mode throws NotSupportedException. The technology initializer is not built for
    ''' INTERNAL, which does not use it.
    ''' </summary>
    Public Class TesterInitializerFactory
        ''' <summary>
        ''' The technology initializer is built before the mode is checked, so its constructor
        ''' exceptions come before NotSupportedException. For INTERNAL it stays Nothing, and
        ''' PRACTICE and FIELD share one mode initializer type.
        ''' </summary>
        Public Shared Function Create(ByRef ui As IUI) As IModeInitializer
            Dim modeInitializer As IModeInitializer = Nothing
            Dim techInitializer As ITechnologyInitializer = Nothing

            Dim mode As Integer = ui.GetAppMode()
            If mode = Tester.AppMode.INTERNAL Then
                ' DesktopModeInitializer does not take a technology initializer.
            ElseIf ui.IsMSeries Then
                techInitializer = New MSeriesTechInitializer(ui)
            Else
                techInitializer = New PreMSeriesTechInitializer(ui)
            End If

            Select Case mode
                Case Tester.AppMode.STAND_ALONE
                    modeInitializer = New StandAloneModeInitializer(ui, techInitializer)
                Case Tester.AppMode.PRACTICE
                    modeInitializer = New FieldTesterModeInitializer(ui, techInitializer)
                Case Tester.AppMode.FIELD
                    modeInitializer = New FieldTesterModeInitializer(ui, techInitializer)
                Case Tester.AppMode.INTERNAL
                    modeInitializer = New DesktopModeInitializer(ui)
                Case Tester.AppMode.RFS_TESTER_MODE
                    modeInitializer = New StationaryTesterModeInitializer(ui, techInitializer)
                Case Else
                    Throw New NotSupportedException("That AppMode does not exist")
            End Select
            Return modeInitializer
        End Function
    End Class

End Namespace
