' Builds the analysis form for a named interface, or hands back one already open. InitForm scans
' the shared list in atd.com.FormList and returns the stored form when a row's name matches and
' its form reference is set. Otherwise it uses reflection to call the InitForms method named
' "initForm" plus the interface name. That method constructs the form and passes it through
' SetChildAttributes, which wires in the reference objects, hides the form, registers it with the
' UI and applies compact sizing.
Imports System.Reflection
Imports belmemex.util
Imports ZenroLin.belmemex.emax
Public Class FormInitializer

    ''' <summary>
    ''' Returns the form as Object. It returns Nothing when no matching InitForms method exists or
    ''' when the new form's FormInitialize is not True. Any exception is displayed and then rethrown
    ''' to the caller.
    ''' </summary>
    Shared Function InitForm(ByRef atd As ActiveTestData, ByVal interfaceName As String)
        Try
            ' This is set before the lookup, so the current interface name is updated even when an
            ' already open form is returned.
            atd.com.CurrentInterfaceName = interfaceName
            'Initialize form access for one running instance or create new
            Dim InitForms As New InitForms(ReferenceObjects.CreateReferenceObject(atd.GetUIRef), atd)
            Dim formFound As Boolean
            Dim p As Integer
            Dim mi As MethodInfo
            ' Each row is used as a pair: column 0 is compared against the interface name, and
            ' column 1 is returned as its open form or checked for Nothing.
            Dim Temp As Object(,) = atd.com.FormList

            'search for form in list
            For p = 0 To Temp.GetUpperBound(0)
                If Temp(p, 0) IsNot Nothing Then
                    ' Names match case-insensitively, so "powerresults" finds a row stored as
                    ' "PowerResults".
                    If Temp(p, 0).ToLower = interfaceName.ToLower Then
                        formFound = True
                        Exit For
                    End If
                End If
                ' Leaving on the last row keeps p at the upper bound instead of one past it, so
                ' after a fruitless scan p still indexes a real row. With an empty list the loop
                ' body never runs and p stays 0.
                If p = Temp.GetUpperBound(0) Then Exit For
            Next
            'If form not in list then create a new form and store the reference in the list
            '   otherwise, show the active form
            If Not formFound OrElse Temp(p, 1) Is Nothing Then
                ' For example, the interface name "PowerResults" resolves to initFormPowerResults;
                ' a name with no such method takes the Exit below and returns Nothing.
                mi = General.getMember(InitForms, New String() {"initForm" & interfaceName}, True)
                If mi Is Nothing Then Exit Function
                'reset close ALL to false so it won't close window when form closes and do mark in tree
                'This happens in TestSelect
                If atd.com.isAutoTest And atd.com.TreeNodeList IsNot Nothing Then
                    atd.com.CloseAll = False
                    FormControlSharedMethods.AutoTestCheckMark(If(formFound, Temp(p, 0), interfaceName), False, atd.com.TreeNodeList)
                End If
                ' Every initForm method takes no parameters, hence the Nothing argument array; the
                ' result is whatever that method returns, possibly Nothing.
                Return (mi.Invoke(InitForms, Nothing))
            Else
                Return (Temp(p, 1))
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw
        End Try
    End Function
End Class

''' <summary>
''' Holds one factory method per interface name. The method names must be "initForm" plus the exact
''' interface name for InitForm's reflection lookup to reach them.
''' </summary>
Public Class InitForms
    Private _refs As ReferenceObjects
    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
    Public Sub New(ByRef refObjects As ReferenceObjects, atd As ZenroLin.belmemex.emax.ActiveTestData)
        _refs = refObjects
        Me.ActiveTestData = atd
    End Sub
    Friend Function initFormEccenSpectrum() As FormEccenSpectrum
        Dim form As New FormEccenSpectrum(_refs)
        Return SetChildAttributes(form)
    End Function

    Friend Function initFormRotEvalSpectrum() As FormCurrentSpectrum
        Dim form As New FormCurrentSpectrum(_refs)
        Return SetChildAttributes(form)
    End Function

    Friend Function initFormDemodSpectrum() As FormDemodSpectrum
        Dim form As New FormDemodSpectrum(_refs)
        Return SetChildAttributes(form)
    End Function

    Friend Function initFormInRushSpectrumSixChannel() As FormInRushSixChannel
        Dim form As New FormInRushSixChannel(_refs)
        Return SetChildAttributes(form)
    End Function
    ''' <summary>
    ''' This method has no declared return type. It builds the six-channel form when the inrush
    ''' capture type is SixChannel, and the standard inrush form otherwise.
    ''' </summary>
    Friend Function initFormInRushSpectrum()
        Dim form
        If ActiveTestData.inrush.CaptureType = eInRushCaptureType.SixChannel Then
            form = New FormInRushSixChannel(_refs)
        Else
            form = New FormInRush(_refs)
        End If

        Return SetChildAttributes(form)
    End Function
    ''' <summary>
    ''' DC inrush shares the same capture-type choice as AC inrush.
    ''' </summary>
    Friend Function initFormDCInRushSpectrum()
        Return initFormInRushSpectrum()
    End Function
    Friend Function initFormDCPowerTimeDomain() As FormDCPowerTimeDomain
        Dim form As New FormDCPowerTimeDomain(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormDCCurrentTimeDomain() As FormDCCurrentTD
        Dim form As New FormDCCurrentTD(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormDCCurrentSpectrum() As FormDCCurrentSpectrum
        Dim form As New FormDCCurrentSpectrum(_refs)
        Return SetChildAttributes(form)
    End Function
    ''' <summary>
    ''' The DriveInput entries delegate to the matching Power entries, so both interface names
    ''' produce the same form type.
    ''' </summary>
    Friend Function initFormDriveInputPowerHarmonics() As FormPowerHarmonics
        Return initFormPowerPowerHarmonics()
    End Function
    Friend Function initFormPowerPowerHarmonics() As FormPowerHarmonics
        Dim form As New FormPowerHarmonics(_refs)
        Return SetChildAttributes(form)
    End Function

    Friend Function initFormDriveInputPowerFFT() As FormPowerFFT
        Return initFormPowerPowerFFT()
    End Function
    Friend Function initFormPowerPowerFFT() As FormPowerFFT
        Dim form As New FormPowerFFT(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormDriveInputVCHarmonics() As FormVCHarmonics
        Return initFormPowerVCHarmonics()
    End Function

    Friend Function initFormPowerVCHarmonics() As FormVCHarmonics
        Dim form As New FormVCHarmonics(_refs)
        Return SetChildAttributes(form)
    End Function

    Friend Function initFormDriveInputVCFFT() As FormVCFFT
        Return initFormPowerVCFFT()
    End Function
    Friend Function initFormPowerVCFFT() As FormVCFFT
        Dim form As New FormVCFFT(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormDemodTimeDomain() As FormDemodTD
        Dim form As New FormDemodTD(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormEccenTimeDomain() As FormEccenTD
        Dim form As New FormEccenTD(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormRotEvalTimeDomain() As FormCurrentTD
        Dim form As New FormCurrentTD(_refs)
        Return SetChildAttributes(form)
    End Function

    Friend Function initFormPowerInstantaneous() As FormInstantPower
        Dim form As New FormInstantPower(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormDriveInputInstantaneous() As FormInstantPower
        Return initFormPowerInstantaneous()
    End Function
    Friend Function initFormPowerTimeDomain() As FormPowerTimeDomain
        Dim form As New FormPowerTimeDomain(_refs)
        Return SetChildAttributes(form)
    End Function
    Friend Function initFormDriveInputTimeDomain() As FormPowerTimeDomain
        Return initFormPowerTimeDomain()
    End Function

    Friend Function initFormDriveInputResults() As FormPowerResults
        Return initFormPowerResults()
    End Function
    Friend Function initFormPowerResults() As FormPowerResults
        Select Case _refs.ActiveAsset.belmemex_as_type_id
            Case 4, 8 'these are Induction motors, values will come from 2D hash 229
            Case Else

        End Select
        Dim form As New FormPowerResults(_refs)
        Return SetChildAttributes(form)
    End Function

    Public Function initFormPowerPhasor() As FormPowerPhasor
        Dim form As New FormPowerPhasor(_refs)
        Return SetChildAttributes(form)
    End Function
    Public Function initFormDriveInputPhasor() As FormPowerPhasor
        Return initFormPowerPhasor()
    End Function
    ''' <summary>
    ''' Wires a new form through late binding, so each form passed in must expose Hide, setUiRef,
    ''' setpdoRef, setReportRef, setLocation, ActiveTestData and FormInitialize. The form is hidden
    ''' before wiring. It is returned only when FormInitialize is True, and Nothing is returned
    ''' otherwise.
    ''' </summary>
    Private Function SetChildAttributes(ByRef child As Object) As Object
        Try
            child.Hide()
            child.setUiRef(_refs.UI)
            child.setpdoRef(_refs.Pdo)
            child.setReportRef = _refs.Report
            child.setLocation = _refs.Location
            child.ActiveTestData = ActiveTestData
            If child.FormInitialize = True Then
                'graph only approach rev 2D 191202
                If Not ActiveTestData.com.FormSizeIsCompact And _refs.UI.RunningInSimplified = True Then
                    _refs.UI.openFormData.addForm(child.GetHashCode, name, child)
                    _refs.UI.addform(child)
                End If
                'standard complete user interface
                If Not ActiveTestData.com.FormSizeIsCompact And _refs.UI.RunningInSimplified = False Then
                    _refs.UI.openFormData.addForm(child.GetHashCode, name, child)
                    _refs.UI.addform(child)
                End If
                'this applies to both interfaces with graph only
                If ActiveTestData.com.FormSizeIsCompact Then ResizeGraphOnlyStartup(child)
                Return child
            End If
            Return Nothing
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Every form gets a fixed 400 by 300 size. The top, bottom and right panels are hidden and the
    ''' context menu checks switch to graph only only when the form allows it.
    ''' </summary>
    Private Sub ResizeGraphOnlyStartup(ByVal f)
        f.Width = 400
        f.Height = 300
        If f.ResizeGraphOnlyAllowed = True Then
            f.PanelTop.Visible = False
            f.PanelBottom.Visible = False
            f.PanelRight.Visible = False
            f.ctxtMenuShowGraphOnly.Checked = True
            f.ctxtMenuShowAll.Checked = False
        End If

    End Sub

End Class
