' Sets up a model-management form that is part of a partial class and holds that form's state. The
' constructor passes the references to the base form, builds the designer components and, in
' simplified mode only, sets the simplified menu's button states and hides Cancel. Dispose frees
' those components and clears the shared FormModelManager reference.
#Region "Imports"

Imports System.Drawing.Printing

Imports AssetManager.UserInterface
Imports belmemex.BelmemexVisualElementUtils

#End Region ' Imports

Namespace belmemex.assetmanager

    Partial Public Class FormManageModels
        Inherits Global.belmemex.util.BelmemexForm

#Region "cTor"

        Public Sub New(ByRef references As ReferenceObjects)
            MyBase.New(references, True)

            ' The following call is required by the Windows Form Designer.
            InitializeComponent()

            ' CBool converts the simplified-mode flag, so a non-Boolean value also works here.
            If CBool(UI.runningInSimplified) Then
                Dim buttonS As New Global.belmemex.util.SimpleControlPanelButtonsState(True)
                With buttonS
                    ' In each SetValues pair, GoBack is the only button given True, True and
                    ' TestSelection the only one given False, False.
                    .ComposeNote.SetValues(True, False)
                    .GoBack.SetValues(True, True)
                    .TestSelection.SetValues(False, False)
                    .FaultZone.SetValues(True, False)
                    .TestHistory.SetValues(True, False)
                    .MessageCenter.SetValues(True, False)

                End With

                ' The state is applied only once all six buttons are set.
                UI.simplifiedmenucontroller.SetButtonEnabledState(buttonS)
                Me.ButtonCancel.Visible = False
            End If

        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)

            If (disposing) Then
                If Not (Me.components Is Nothing) Then
                    Me.components.Dispose()
                End If
                ' Clearing this shared reference keeps it from pointing at the disposed form.
                If clsFormRef.FormModelManager IsNot Nothing Then
                    clsFormRef.FormModelManager = Nothing
                End If
            End If
            ' The base form is disposed on both paths, after this class's own cleanup.
            MyBase.Dispose(disposing)


        End Sub

#End Region ' cTor

#Region "Members"
        Private _emaxTestSelect As FormTestSelection = Nothing
        Private _mceTestSelect As Form = Nothing
        Private _manageModelRight As Boolean = False
        Private _createAssetRight As Boolean = False
        Private _columnHeader1 As ColumnHeader = New ColumnHeader


        Private _listViewPtrList As ArrayList = New ArrayList


        Private _currentTSArrayList As ArrayList = New ArrayList



#End Region

#Region " FormManageModels Members "
        Private _externalModelID As String = ""
        Private _externalAssetType As String = ""
        ''' <summary>
        ''' Defaults to LightGray.
        ''' </summary>
        Private _restrictedSiteColour As Color = System.Drawing.Color.LightGray

#End Region

    End Class

End Namespace
