' Checks whether an EMAX tester answers, using the Modular value in the first row of the active
' selection's "emax" table to pick the path. For 0, a board type is taken from the app security
' data (kept at 214 in practice mode), passed to the EmaxRun component, and a power capture result
' of 1 means the tester was found. For 1, the code creates types from the MCIRunM assembly by
' reflection and enables the tester's USB through Devcon. It then reads the hardware data up to
' three times and always tries to disable USB before leaving. Any exception shows "not connected"
' and leaves the default False result.
Imports System.Reflection
Imports belmemex.util.MultiLang

Namespace tester
Public Class TesterFinder
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' This field is untyped, so all calls on it are late-bound.
    ''' </summary>
    Private _online
    Public Sub New(ByRef refs As ReferenceObjects, ByRef online As Object)
        _refs = refs
        _online = online
    End Sub
    Public Function FindEmax() As Boolean
        Try
            ' A Modular value other than 0 or 1 matches no case and the function returns its
            ' default False.
            Select Case CInt(_refs.ActiveSelection.TechComponent.Tables("emax").Rows(0)("Modular"))
                Case 0
                    Dim boardRevision As String = ""
                    Dim BoardType As Integer = 214

                    If _refs.ActiveSelection.isPractice = 0 Then
                        ' Exit Try jumps past the Select to the end of the function, so it returns
                        ' False; getEmaxBoardType has already shown the error.
                        If (Not getEmaxBoardType(_refs.ActiveSelection.AppSecurity, BoardType)) Then Exit Try
                    End If

                    Dim DataAcqRunRef = _refs.GetComponentRef("EmaxRun")
                    DataAcqRunRef.SetBoardType = BoardType
                    Dim chans(0) As Integer
                    Dim elapsedTime As Single
                    Dim BoardRev As Short
                    ' The late-bound result is converted to Integer, and only a value of 1 counts
                    ' as a found tester.
                    If CInt(DataAcqRunRef.CapturePower(2048, 60, 204.8, chans, elapsedTime, BoardRev, boardRevision, _refs.Location, _refs.ActiveSelection.isPractice, , , 1)) = 1 Then Return True
                    Return False

                Case 1
                    Dim McirunRef = _refs.GetComponentRef("MCIRunM")
                    Dim MCIAssembly As Assembly = McirunRef.MCIAssembly
                    Dim MCICommand = Activator.CreateInstance(MCIAssembly.GetType("CalreLin.Cmd.Emax"))
                    Dim hwinfo = Activator.CreateInstance(MCIAssembly.GetType("CalreLin.T_MCI_NET_HARDWARE_DATA"))
                    hwinfo.tsFlashHeader = Activator.CreateInstance(MCIAssembly.GetType("CalreLin.T_MCI_NET_FLASH_HEADER"))
                    Dim serial As String = ""
                    Dim usbStatus As Integer

                    ' Devcon.exe is expected in the folder of the MCIRunM component.
                    Dim _asCurrentEmaxHWVersion As String = _refs.UI.getComponentAssemblyLocation("MCIRunM")

                    _online.DevconPath = System.IO.Path.Combine(_asCurrentEmaxHWVersion, "Devcon.exe")
                    usbStatus = _online.EnableTesterUSB(serial)
                    ' On any status other than 1, the serial string is shown to the user as info
                    ' text, and USB is still disabled below.
                    If usbStatus = 1 Then
                        ' A non-zero usBCDVersion means the tester returned hardware data. After
                        ' three zero readings, the loop ends and the function returns False.
                        For count = 1 To 3
                            Try
                                MCICommand.HardwareData(hwinfo)
                            Catch
                                ' USB is disabled before the exception is rethrown, so the outer
                                ' catch can report that the tester is not connected.
                                _online.DisableTesterUSB(serial)
                                Throw
                            End Try
                            If hwinfo.usBCDVersion <> 0 Then
                                usbStatus = _online.DisableTesterUSB(serial)
                                Return True
                            End If
                        Next
                    Else
                        InformUser.Info(serial, "")
                    End If
                    usbStatus = _online.DisableTesterUSB(serial)
                    Return False
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Info(Translate("EMAX Tester is not connected."), Translate("EMAX Communication"))
        End Try
    End Function
   
    ''' <summary>
    ''' Returns True only when BoardType was read from the first row of the "emax" table. On
    ''' failure, BoardType keeps the value it had on entry.
    ''' </summary>
    Function getEmaxBoardType(ByRef dsAppSecurity As DataSet, ByRef BoardType As Integer) As Boolean
        getEmaxBoardType = False
        Try
            Dim dr() As DataRow
            dr = dsAppSecurity.Tables("emax").Select()
            BoardType = dr(0)("BoardType")
            getEmaxBoardType = True

        Catch ex As Exception
            InformUser.ProgramError(Translate("Invalid CD Key EMAX Info"), Translate("EMAX Calibration"))
        End Try

    End Function
End Class
End Namespace
