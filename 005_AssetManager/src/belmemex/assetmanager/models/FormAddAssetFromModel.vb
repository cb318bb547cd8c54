' Collects the details for a new asset built from a model and passes the work to an
' AddAssetFromModelView. The view reads and fills the form's controls through the interface
' properties. The form sends user actions back to the view: asset type changes and OK clicks.
' FormInitialize must run before any combo box or button event, because those handlers call the
' stored view. Closing the form clears its shared entry in clsFormRef.
Imports System.ComponentModel
Imports belmemex.util

Namespace belmemex.assetmanager.models
Public Class FormAddAssetFromModel
    Inherits BelmemexForm
    Implements IAddAssetFromModelForm


    ''' <summary>
    ''' Used as a permanent hint icon beside the name box that lists the disallowed characters, not
    ''' as a reaction to a failed check.
    ''' </summary>
    Private WithEvents TxtBoxProvider As New ErrorProvider
    ''' <summary>
    ''' Assigned only in FormInitialize and stays Nothing until then, so events raised earlier would
    ''' fail when they call into it.
    ''' </summary>
    Private _view As AddAssetFromModelView
    Public Sub New(ByRef refObjects As ReferenceObjects)
        MyBase.New(refObjects, True)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub ComboBoxAssetType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxAssetType.SelectedIndexChanged

        ' SelectedIndexChanged also fires when the list or selection is changed from code, so the
        ' view must already be set when the view fills this combo box.
        _view.AssetTypeChanged()

    End Sub

    Private Sub ButtonApply_Click(sender As Object, e As EventArgs)
        If stringSanitizer.IsValidString(TextBoxTemplateName.Text) Then
            _view.CreateAsset()
        Else
            MessageBox.Show(
                MultiLang.Translate("Name entry is invalid"),
                MultiLang.Translate("Invalid entry"),
                MessageBoxButtons.OK,
                MessageBoxIcon.Information)
        End If

    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' The name is checked here before the view creates anything; an invalid name only shows a
        ' message and leaves the form open for correction.
        If stringSanitizer.IsValidString(TextBoxTemplateName.Text) Then
            _view.CreateAsset()
        Else
            MessageBox.Show(
                MultiLang.Translate("Name entry is invalid"),
                MultiLang.Translate("Invalid entry"),
                MessageBoxButtons.OK,
                MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        MyBase.Close()

    End Sub

    ''' <summary>
    ''' Clears the global reference held in clsFormRef as the form closes.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        clsFormRef.FormAddAssetFromModel = Nothing
    End Sub

    ''' <summary>
    ''' These properties hand the designer controls to the view; a setter changes which control the
    ''' form's field, getter and handlers refer to.
    ''' </summary>
    Public Property AssetLocationTextbox As TextBox Implements IAddAssetFromModelForm.AssetLocationTextbox
        Get
            Return TextBoxLocation
        End Get
        Set(value As TextBox)
            TextBoxLocation = value
        End Set
    End Property

    Public Property AssetNameTextbox As TextBox Implements IAddAssetFromModelForm.AssetNameTextbox
        Get
            Return TextBoxTemplateName
        End Get
        Set(value As TextBox)
            TextBoxTemplateName = value
        End Set
    End Property


    Public Property AssetTypesComboBox As ComboBox Implements IAddAssetFromModelForm.AssetTypesComboBox
        Get
            Return ComboBoxAssetType
        End Get
        Set(value As ComboBox)
            ComboBoxAssetType = value
        End Set
    End Property

    Public Property CreatedByUserTextbox As TextBox Implements IAddAssetFromModelForm.CreatedByUserTextbox
        Get
            Return TextBoxCreatedBy
        End Get
        Set(value As TextBox)
            TextBoxCreatedBy = value
        End Set
    End Property

    Public Property DateCreatedTextbox As TextBox Implements IAddAssetFromModelForm.DateCreatedTextbox
        Get
            Return TextBoxDateCreated
        End Get
        Set(value As TextBox)
            TextBoxDateCreated = value
        End Set
    End Property

    Public Property ModelTypesComboBox As ComboBox Implements IAddAssetFromModelForm.ModelTypesComboBox
        Get
            Return ComboBoxModel
        End Get
        Set(value As ComboBox)
            ComboBoxModel = value
        End Set
    End Property

    Public Sub FormInitialize(ByRef add_asset_from_model_view As AddAssetFromModelView) Implements IAddAssetFromModelForm.FormInitialize
        ' The hint is set up before the null check below, so it is already applied even when the
        ' method throws.
        TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
        TxtBoxProvider.Icon = (My.Resources.InfoCircle)
        TxtBoxProvider.SetError(TextBoxTemplateName, MultiLang.Translate("Invalid characters: ' "" < > | "))
        ' The view is required; a missing one is rejected at once rather than failing later in an
        ' event handler.
        If add_asset_from_model_view Is Nothing Then
            Throw New NullReferenceException("View cannot be null")
        Else
            _view = add_asset_from_model_view
        End If
    End Sub

    Public Overloads Sub Show() Implements IAddAssetFromModelForm.Show
        ' Shows the form through the base overload that takes False, then raises it above other
        ' windows.
        MyBase.Show(False)
        MyBase.BringToFront()

    End Sub
    Public Overloads Sub Close() Implements IAddAssetFromModelForm.Close
        MyBase.Close()
    End Sub

    Public Sub DisableViewModelNameplate() Implements IAddAssetFromModelForm.DisableViewModelNameplate

    End Sub

    Public Sub EnableViewModelNameplate() Implements IAddAssetFromModelForm.EnableViewModelNameplate

    End Sub


    Public Sub BringToForeground() Implements IAddAssetFromModelForm.BringToForeground
        MyBase.BringToFront()
    End Sub
End Class
End Namespace
