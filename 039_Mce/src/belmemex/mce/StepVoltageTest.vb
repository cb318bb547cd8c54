Namespace belmemex.mce
''' <summary>
''' The classic step voltage test window (MceInterface.initFormStepVoltageTest): an MDI child of the
''' main window holding the step voltage test screen (StepVoltageTestForm), set up from the
''' selected asset's test setup.
''' </summary>
Public Class StepVoltageTest
    Inherits Global.belmemex.util.BelmemexForm

    Private _testSelection As Object
    Private _testForm As StepVoltageTestForm

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)
        Me.Text = MultiLang.Translate("Step Voltage Test")
        Me.Size = New Size(1000, 700)
    End Sub

    Public WriteOnly Property setTestSelectionRef As Object
        Set(ByVal value As Object)
            _testSelection = value
        End Set
    End Property

    ''' <summary>The test screen inside this window, once FormInitialize has run.</summary>
    Public ReadOnly Property TestForm As StepVoltageTestForm
        Get
            Return _testForm
        End Get
    End Property

    ''' <summary>
    ''' Builds the step voltage setup (test type AC_SV) of the selected section from test_setup and
    ''' puts the test screen into this window.
    ''' </summary>
    Public Sub FormInitialize(ByVal mode As Integer, ByVal test_setup As DataSet)
        Dim section_id As Integer = CInt(UI.activeSelection.test.belmemex_as_sect_id)
        Dim setup As New ZenroLin.Mce.Test.StepVoltageTestSetup(test_setup, ZenroLin.BelmemexSectionType.Stator, section_id,
                                                              CInt(ConstantsEntities.DIAG_TECH_CLASS.Rotor), 0, 0)
        _testForm = New StepVoltageTestForm(References, setup)
        _testForm.setTestSelectionRef = _testSelection
        _testForm.TopLevel = False
        _testForm.FormBorderStyle = FormBorderStyle.None
        _testForm.Dock = DockStyle.Fill
        Controls.Add(_testForm)
        _testForm.FormInitialize()
        _testForm.Show()
    End Sub

    ''' <summary>
    ''' Closing the window closes its test screen first, which offers to save the test (its OnClosing); the window
    ''' stays open while the screen does (a failed save).
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If _testForm IsNot Nothing AndAlso Not _testForm.IsDisposed Then
            _testForm.Close()
            e.Cancel = Not _testForm.IsDisposed
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
End Namespace
