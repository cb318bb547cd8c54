' Adapts a MainForm to the IUI interface so start-up code such as TesterStartup can work without
' depending on the form directly. Every member delegates in one step to the form: to its active
' selection and that selection's hardware record, to its licensing object, or to its own helper
' methods. No state is kept beyond the form reference, so values read here reflect the form at the
' moment of the call, and writes go straight to it.
Imports System.Data
Imports MCEGoldGUI

Namespace belmemex.ui

    Public Class UiWrapper
        Implements IUI


        Private ui As MainForm

        ''' <summary>
        ''' A null form is rejected here, so every later member can dereference the field without
        ''' checking.
        ''' </summary>
        Public Sub New(ByRef uiRef As MainForm)

            If (uiRef IsNot Nothing) Then
                ui = uiRef
            Else
                Throw New ArgumentNullException("UI cannot be null")
            End If

        End Sub

        Public Function GetAppMode() As Integer Implements IUI.GetAppMode
            Return ui.activeSelection.appMode
        End Function

        Public Function GetComponentRef(componentName As String) As Object Implements IUI.GetComponentRef
            Return ui.getComponentRef(componentName)
        End Function


        Public Function GetUIControls() As System.Windows.Forms.Control.ControlCollection Implements IUI.GetUIControls
            Return ui.Controls
        End Function

        Public Function IsAppModeTester() As Boolean Implements IUI.IsAppModeTester
            Return ui.isAppModeTester()
        End Function

        Public Function IsInternal() As Boolean Implements IUI.IsInternal
            Return ui.Licensing.IsInternal

        End Function

        Public Function IsMSeries() As Boolean Implements IUI.IsMSeries
            Return ui.isMSeries
        End Function

        ''' <summary>
        ''' The selection stores practice mode as a number, and any nonzero value counts as
        ''' practice; for example, 2 gives True.
        ''' </summary>
        Public Function IsPractice() As Boolean Implements IUI.IsPractice
            Return (ui.activeSelection.isPractice <> 0)
        End Function

        ''' <summary>
        ''' These properties read and write the active selection's hardware record, so a value set
        ''' here changes that record on the form.
        ''' </summary>
        Public Property SerialId As String Implements IUI.SerialId
            Get
                Return ui.activeSelection.hardWare.SerialID
            End Get
            Set(value As String)
                ui.activeSelection.hardWare.SerialID = value
            End Set
        End Property

        Public Property TesterFound As Boolean Implements IUI.TesterFound
            Get
                Return ui.activeSelection.hardWare.TesterFound
            End Get
            Set(value As Boolean)
                ui.activeSelection.hardWare.TesterFound = value
            End Set
        End Property

        Public Property TesterMatch As Boolean Implements IUI.TesterMatch
            Get
                Return ui.activeSelection.hardWare.TesterMatch
            End Get
            Set(value As Boolean)
                ui.activeSelection.hardWare.TesterMatch = value
            End Set
        End Property

        Public Sub UpdateTextStatus(statusText As String) Implements IUI.UpdateTextStatus
            ui.UpdateTextStatus(statusText)
        End Sub


        ''' <summary>
        ''' The licensed serial and Z8 number come from licensing, unlike SerialId and ZNumber,
        ''' which come from the hardware record.
        ''' </summary>
        Public Function GetDssSerialNumber() As Integer Implements IUI.GetDssSerialNumber
            Return ui.Licensing.SerialNumber
        End Function

        Public Property ZNumber As String Implements IUI.ZNumber
            Get
                Return ui.activeSelection.hardWare.ZNumber
            End Get
            Set(value As String)
                ui.activeSelection.hardWare.ZNumber = value
            End Set
        End Property

        Public Function GetDssZNumber() As String Implements IUI.GetDssZNumber
            Return ui.Licensing.Z8Number
        End Function

        ''' <summary>
        ''' Each technology is detected only by the presence of a table with that name (emax or mce)
        ''' in the selection's TechComponent DataSet; the table's rows are not inspected.
        ''' </summary>
        Public Function ContainsEMaxTech() As Boolean Implements IUI.ContainsEMaxTech
            Return ui.activeSelection.TechComponent.Tables().Contains("emax")
        End Function

        Public Function ContainsMCETech() As Boolean Implements IUI.ContainsMCETech
            Return ui.activeSelection.TechComponent.Tables().Contains("mce")
        End Function
        Public Function GetTechComponentDS() As DataSet Implements IUI.GetTechComponentDS
            Return ui.activeSelection.TechComponent
        End Function


        ''' <summary>
        ''' TesterStartup passes the base directory joined with an assembly's InterfaceLocation as
        ''' the file argument.
        ''' </summary>
        Public Function GetStartupMethodName(interfaceFile As String) As String Implements IUI.GetStartupMethodName
            Return ui.getStartUpMethodName(interfaceFile)
        End Function


        Public Function GetComponentAssemblyLocation(name As String) As String Implements IUI.GetComponentAssemblyLocation
            Return ui.getComponentAssemblyLocation(name)
        End Function


        Public Function IsStationTester() As Boolean Implements IUI.IsStationTester
            Return ui.isStationTester()
        End Function

    End Class

End Namespace
