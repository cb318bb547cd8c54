' A dialog that collects the details for creating an asset from a model and passes all logic to an
' AddAssetFromModelView. The view is attached through FormInitialize, then reads and fills the
' form's text boxes and combo boxes through the interface properties. Selection changes and button
' clicks forward straight to the view, so FormInitialize must run before the user can interact. In
' simplified mode the constructor sets the shared control panel's button states and swaps the
' form's own OK/Cancel buttons for a single panel button.
Imports AssetManager.belmemex.assetmanager.models
Imports belmemex.util

Public Class FormAddAssetFromModelSimplified : Inherits BelmemexForm : Implements IAddAssetFromModelForm

    ''' <summary>
    ''' Assigned only in FormInitialize; every event handler calls into it and would fail while it
    ''' is still Nothing.
    ''' </summary>
    Private _view As AddAssetFromModelView
    ''' <summary>
    ''' Stays Nothing unless running in simplified mode, which is why the VisibleChanged handler
    ''' checks it.
    ''' </summary>
    Private _saveButton As Button

    Public Sub New(ByRef ref_objects As ReferenceObjects, Optional user_assigned_asset_name As String = "")
        MyBase.New(ref_objects, True)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Dim runningInSimplified As Boolean = CBool(UI.runningInSimplified)

        ' Each shared panel button gets its values here; ButtonOk_Click later sets GoBack's first
        ' value to False during creation and then back to True.
        If runningInSimplified Then
            Dim simpleControlPanelButtonsState As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)

            With simpleControlPanelButtonsState
                .ComposeNote.SetValues(False, True)
                .GoBack.SetValues(True, True)
                .TestSelection.SetValues(False, False)
                .FaultZone.SetValues(False, True)
                .TestHistory.SetValues(False, True)
                .MessageCenter.SetValues(False, True)
            End With

            Call UI.simplifiedmenucontroller.SetButtonEnabledState(simpleControlPanelButtonsState)

            ' Stands in for the hidden ButtonOk and is wired to the same ButtonOk_Click handler,
            ' so inside that handler sender is this panel button.
            _saveButton = New Button
            _saveButton.Text = MultiLang.Translate("Okay")
            _saveButton.Width = 120
            _saveButton.Tag = New SimplifiedButtonTag("Add Asset", SimplifiedIconSelection.okay, Nothing)

            AddHandler _saveButton.Click, AddressOf ButtonOk_Click


            ' Registered with this form's hash code, which ties the panel button to this form
            ' instance.
            Call UI.simplifiedmenucontroller.AddButtonToPanel(_saveButton, Me.GetHashCode())

            ButtonOk.Visible = False
            ButtonCancel.Visible = False


            ' The model icon comes from the AssetManager Icons folder, or from the default icon if
            ' that file is absent; if loading throws, the form's own icon is added under the key
            ' "modelIcon" and modelIcon stays Nothing.
            Dim icon_path As String = ""
            Dim modelIcon As System.Drawing.Icon = Nothing

            Try

                icon_path = IO.Path.Combine(UI.getComponentAssemblyLocation("AssetManager"), "Icons", "model.ico")
                If (Not System.IO.File.Exists(icon_path)) Then
                    icon_path = UI.returnDefaultIcon
                End If

                modelIcon = New System.Drawing.Icon(icon_path, New Size(48, 48))

            Catch ex As Exception
                ButtonImageList.Images.Add("modelIcon", Me.Icon.ToBitmap())
            End Try


            ButtonImageList.ColorDepth = ColorDepth.Depth32Bit
            ButtonImageList.ImageSize = New Size(48, 48)
            If modelIcon IsNot Nothing Then
                ButtonImageList.Images.Add(modelIcon.ToBitmap())
            End If


            'assign button images and set image index
            Me.btnViewModelInformation.ImageList = ButtonImageList
            ' Index 1 is the second entry in the list, so the button shows an image only when the
            ' list holds at least two.
            Me.btnViewModelInformation.ImageIndex = 1

        End If

        ' An empty or missing name leaves the name box as the designer set it.
        If (Not String.IsNullOrEmpty(user_assigned_asset_name)) Then
            TextBoxTemplateName.Text = user_assigned_asset_name
        End If
    End Sub

    ''' <summary>
    ''' Only stores the reference; nothing is read from the view here.
    ''' </summary>
    Public Sub FormInitialize(ByRef add_asset_from_model_view As AddAssetFromModelView) Implements IAddAssetFromModelForm.FormInitialize
        _view = add_asset_from_model_view
    End Sub

    Public Overloads Sub Show() Implements IAddAssetFromModelForm.Show
        ' Resets the cursor, which ButtonOk_Click may have set to the wait cursor.
        Me.Cursor = Cursors.Default
        MyBase.Show(False)
        MyBase.BringToFront()
    End Sub

    Private Sub cBoxAssetTypes_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cBoxAssetTypes.SelectedIndexChanged
        _view.AssetTypeChanged()
    End Sub

    ''' <summary>
    ''' The form and the clicked button are disabled while the view creates the asset, so a second
    ''' click cannot start another creation. The late-bound sender.enabled works for both ButtonOk
    ''' and the panel button.
    ''' </summary>
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.Enabled = False
            sender.enabled = False

            Dim runningInSimplified As Boolean = CBool(UI.runningInSimplified)

            If runningInSimplified Then
                Dim simpleControlPanelButtonsState As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)

                With simpleControlPanelButtonsState
                    .ComposeNote.SetValues(False, True)
                    ' GoBack is turned off only while CreateAsset runs, so the user cannot
                    ' navigate away mid-creation.
                    .GoBack.SetValues(False, True)
                    .TestSelection.SetValues(False, False)
                    .FaultZone.SetValues(False, True)
                    .TestHistory.SetValues(False, True)
                    .MessageCenter.SetValues(False, True)
                End With

                Call UI.simplifiedmenucontroller.SetButtonEnabledState(simpleControlPanelButtonsState)
            End If

            _view.CreateAsset()

        Catch ex As Exception
            ' Errors from creation appear in a message box and are not rethrown.
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Runs whether creation succeeds or throws, so the form, the button and the panel
            ' state are always restored.
            Me.Cursor = Cursors.Default
            sender.enabled = True
            Me.Enabled = True

            Dim runningInSimplified As Boolean = CBool(UI.runningInSimplified)

            If runningInSimplified Then
                Dim simpleControlPanelButtonsState As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)

                With simpleControlPanelButtonsState
                    .ComposeNote.SetValues(False, True)
                    .GoBack.SetValues(True, True)
                    .TestSelection.SetValues(False, False)
                    .FaultZone.SetValues(False, True)
                    .TestHistory.SetValues(False, True)
                    .MessageCenter.SetValues(False, True)
                End With

                Call UI.simplifiedmenucontroller.SetButtonEnabledState(simpleControlPanelButtonsState)
            End If
        End Try
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

    Private Sub btnViewModelInformation_Click(sender As Object, e As EventArgs) Handles btnViewModelInformation.Click
        ' The form is hidden, not closed, so its entries survive while the view shows the model
        ' information.
        Me.Visible = False
        _view.DisplayModelInformation()
    End Sub

#Region "IAddAssetFromModelForm"

    ''' <summary>
    ''' These properties hand the view the form's own controls. A setter only replaces the field
    ''' reference, and for the combo boxes the Handles clauses follow the new instance.
    ''' </summary>
    Public Property AssetLocationTextbox() As TextBox Implements IAddAssetFromModelForm.AssetLocationTextbox
        Get
            Return TextBoxLocation
        End Get
        Set(value As TextBox)
            TextBoxLocation = value
        End Set
    End Property

    Public Property AssetNameTextbox() As TextBox Implements IAddAssetFromModelForm.AssetNameTextbox
        Get
            Return TextBoxTemplateName
        End Get
        Set(value As TextBox)
            TextBoxTemplateName = value
        End Set
    End Property

    Public Property AssetTypesComboBox() As ComboBox Implements IAddAssetFromModelForm.AssetTypesComboBox
        Get
            Return cBoxAssetTypes
        End Get
        Set(value As ComboBox)
            cBoxAssetTypes = value
        End Set
    End Property

    Public Property CreatedByUserTextbox() As TextBox Implements IAddAssetFromModelForm.CreatedByUserTextbox
        Get
            Return TextBoxCreatedBy
        End Get
        Set(value As TextBox)
            TextBoxCreatedBy = value
        End Set
    End Property

    Public Property DateCreatedTextbox() As TextBox Implements IAddAssetFromModelForm.DateCreatedTextbox
        Get
            Return TextBoxDateCreated
        End Get
        Set(value As TextBox)
            TextBoxDateCreated = value
        End Set
    End Property

    Public Property ModelTypesComboBox() As ComboBox Implements IAddAssetFromModelForm.ModelTypesComboBox
        Get
            Return cBoxModels
        End Get
        Set(value As ComboBox)
            cBoxModels = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base Close so the view can close the form through the interface;
    ''' ButtonCancel_Click also goes through here.
    ''' </summary>
    Public Overloads Sub Close() Implements IAddAssetFromModelForm.Close
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' The view calls this and EnableViewModelNameplate to gate the model-information button.
    ''' </summary>
    Public Overloads Sub DisableViewModelNameplate() Implements IAddAssetFromModelForm.DisableViewModelNameplate
        btnViewModelInformation.Enabled = False
    End Sub

    Public Overloads Sub EnableViewModelNameplate() Implements IAddAssetFromModelForm.EnableViewModelNameplate
        btnViewModelInformation.Enabled = True
    End Sub

#End Region

    Private Sub cBoxModels_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cBoxModels.SelectedIndexChanged
        _view.ModelTypeChanged()
    End Sub

    ''' <summary>
    ''' Keeps the panel OK button in step with the form, so hiding the form for model information
    ''' also hides that button.
    ''' </summary>
    Private Sub FormAddAssetFromModelSimplified_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged

        If _saveButton IsNot Nothing Then
            _saveButton.Visible = Me.Visible
        End If

    End Sub

    Public Sub BringToForeground() Implements IAddAssetFromModelForm.BringToForeground
        Me.BringToFront()
    End Sub

End Class
