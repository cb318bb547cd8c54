' A Windows Forms panel that passes clicks on its fixed buttons to a SimplifiedMenuController, and
' lets the controller and other callers show, hide and enable those buttons. Icons come from
' mapping an icon selection to a file name, then loading that file at 64x64 from an Icons folder
' under the controller's RootLocation. The constructor requires a controller and builds the icon
' map before applying images, because AddImageToButton reads both. Every click handler catches any
' exception, logs it and shows a translated error box, and all but the exit handler show a wait
' cursor during the call. Extra buttons can be placed on an auxiliary panel, taking their icon and
' tooltip from a SimplifiedButtonTag.
Imports System.Collections.Generic
Imports belmemex.asset
Imports belmemex.testing.ui
Imports belmemex.util
Imports System.IO
Imports System.Drawing
Imports belmemex.common.BLL

Public Class SimplifiedControlPanel


    Private _testFormRef As Windows.Forms.Form = Nothing
    Private _dataFormRef As Windows.Forms.Form = Nothing
    Private _controller As SimplifiedMenuController
    ''' <summary>
    ''' Set only while CloseTheTopForm runs in btnGoBack_Click, so a click that re-enters during
    ''' that call is ignored; it is cleared on both the success and the error path.
    ''' </summary>
    Private _inBackProcess As Boolean = False
    ''' <summary>
    ''' Applied only to buttons passed to AddButton, so added buttons share one font.
    ''' </summary>
    Private DEFAULT_FONT As Font = New Font("Microsoft Sans Serif", 14, FontStyle.Bold)
    ''' <summary>
    ''' Maps each icon selection to its file name; filled once by the constructor, and
    ''' Dictionary.Add would throw if a selection were added twice.
    ''' </summary>
    Private _imageHash As Dictionary(Of SimplifiedIconSelection, String) = New Dictionary(Of SimplifiedIconSelection, String)


    ''' <summary>
    ''' This constructure ensures that all external classes have a reference to the MenuController when
    ''' creating the ControlPanel
    ''' </summary>
    ''' <param name="controller"></param>
    Public Sub New(ByRef controller As SimplifiedMenuController)

        ' The check runs before InitializeComponent, so a null controller fails before any
        ' controls are created.
        If controller IsNot Nothing Then
            Me._controller = controller
        Else
            Throw New ArgumentNullException("Controller cannot be null")
        End If

        InitializeComponent()

        ' Must precede AddImagesToButtons: AddImageToButton indexes this map and throws
        ' KeyNotFoundException for any selection not yet added.
        InitializeImagesHash()

        AddImagesToButtons()

    End Sub

    ''' <summary>
    ''' Only selections registered here can be passed to AddImageToButton, including those carried
    ''' by a SimplifiedButtonTag.
    ''' </summary>
    Private Sub InitializeImagesHash()

        _imageHash.Add(SimplifiedIconSelection.add_button, "add.ico")

        _imageHash.Add(SimplifiedIconSelection.arrow_down, "arrow_down.ico")
        _imageHash.Add(SimplifiedIconSelection.arrow_left, "arrow_left.ico")
        _imageHash.Add(SimplifiedIconSelection.arrow_right, "arrow_right.ico")
        _imageHash.Add(SimplifiedIconSelection.arrow_up, "arrow_up.ico")

        _imageHash.Add(SimplifiedIconSelection.begin_test, "begin_test.ico")

        _imageHash.Add(SimplifiedIconSelection.compose_message, "compose_message.ico")

        _imageHash.Add(SimplifiedIconSelection.default_icon, "default_icon.ico")

        _imageHash.Add(SimplifiedIconSelection.faultzone, "faultzone.ico")

        _imageHash.Add(SimplifiedIconSelection.go_back, "go_back.ico")

        _imageHash.Add(SimplifiedIconSelection.message_center, "message_center.ico")

        _imageHash.Add(SimplifiedIconSelection.[exit], "exit.ico")
        _imageHash.Add(SimplifiedIconSelection.remove_button, "remove.ico")
        _imageHash.Add(SimplifiedIconSelection.retest, "retest.ico")
        _imageHash.Add(SimplifiedIconSelection.save_button, "save.ico")
        _imageHash.Add(SimplifiedIconSelection.stop_test, "stop_test.ico")

        _imageHash.Add(SimplifiedIconSelection.test_history, "test_history.ico")
        _imageHash.Add(SimplifiedIconSelection.test_selection, "test_selection.ico")

    End Sub

    ''' <summary>
    ''' Covers the seven fixed buttons; a button whose icon file is missing keeps its designer text
    ''' and image.
    ''' </summary>
    Public Sub AddImagesToButtons()

        Me.AddImageToButton(Me.btnNotes, SimplifiedIconSelection.message_center)
        Me.AddImageToButton(Me.btnComposeMessage, SimplifiedIconSelection.compose_message)

        Me.AddImageToButton(Me.btnData, SimplifiedIconSelection.test_history)
        Me.AddImageToButton(Me.btnFaultZone, SimplifiedIconSelection.faultzone)
        Me.AddImageToButton(Me.btnTest, SimplifiedIconSelection.test_selection)

        Me.AddImageToButton(Me.btnGoBack, SimplifiedIconSelection.go_back)
        Me.AddImageToButton(Me.btnExit, SimplifiedIconSelection.[exit])

    End Sub

    ''' <summary>
    ''' The map lookup throws for an unmapped selection; otherwise Path.Combine builds the path,
    ''' e.g. save_button with a RootLocation of R gives R\Icons\save.ico. A missing file leaves the
    ''' button untouched rather than failing.
    ''' </summary>
    Public Sub AddImageToButton(ByRef button As Button, ByVal icon As SimplifiedIconSelection)

        Dim iconName As String = _imageHash(icon)
        Dim iconPath As String = IO.Path.Combine(_controller.RootLocation, "Icons", iconName)

        If File.Exists(iconPath) Then

            ' The Icon constructor picks the image in the file closest to 64x64; ToBitmap makes a
            ' separate bitmap, so the icon can be disposed straight away.
            Dim actualIcon As System.Drawing.Icon = New Icon(iconPath, New Size(64, 64))
            Dim image As System.Drawing.Image = actualIcon.ToBitmap()
            actualIcon.Dispose()

            button.Image = image
            ' Text is cleared only once an image is set, so the image shows alone and centered.
            button.Text = ""
            button.ImageAlign = ContentAlignment.MiddleCenter

        End If

    End Sub

    ''' <summary>
    ''' Back and exit are swapped as a pair, so exactly one of them is visible after either method
    ''' runs.
    ''' </summary>
    Public Sub DisplayBackButton()

        btnGoBack.Enabled = True
        btnGoBack.Visible = True

        btnExit.Enabled = False
        btnExit.Visible = False

    End Sub

    Public Sub HideBackButton()

        btnGoBack.Enabled = False
        btnGoBack.Visible = False

        btnExit.Enabled = True
        btnExit.Visible = True

    End Sub

    Public Sub DisplayTestHistoryButton()

        btnData.Enabled = True
        btnData.Visible = True

    End Sub

    Public Sub HideTestHistoryButton()

        btnData.Enabled = False
        btnData.Visible = False

    End Sub

    Public Sub DisplayFaultZoneButton()

        btnFaultZone.Enabled = True
        btnFaultZone.Visible = True

    End Sub

    Public Sub HideFaultZoneButton()

        btnFaultZone.Enabled = False
        btnFaultZone.Visible = False

    End Sub

    Public Sub DisplayTestButton()

        btnTest.Enabled = True
        btnTest.Visible = True

    End Sub

    Public Sub HideTestButton()

        btnTest.Enabled = False
        btnTest.Visible = False

    End Sub

    ''' <summary>
    ''' Only the test button's visibility changes here, not its Enabled state, unlike
    ''' HideTestButton; the other two buttons are both hidden and disabled.
    ''' </summary>
    Public Sub HideButtons()

        btnTest.Visible = False
        Me.HideFaultZoneButton()
        Me.HideTestHistoryButton()

    End Sub

    ''' <summary>
    ''' Mirrors HideButtons: the test button's Enabled state is left as it was.
    ''' </summary>
    Public Sub ShowButtons()

        btnTest.Visible = True
        Me.DisplayTestHistoryButton()
        Me.DisplayFaultZoneButton()

    End Sub

    Public Sub TurnOffTestButton()
        btnTest.Visible = False
    End Sub

    Public Sub TurnOnTestButton()
        btnTest.Visible = True
    End Sub

    ''' <summary>
    ''' Copies visibility and enabled state from the given state object for six buttons; the exit
    ''' button is not touched.
    ''' </summary>
    Public Sub SetButtonEnabledState(buttonStates As Global.belmemex.util.SimpleControlPanelButtonsState)

        With buttonStates

            Me.btnComposeMessage.Visible = .ComposeNote.Visible
            Me.btnComposeMessage.Enabled = .ComposeNote.Enabled

            Me.btnFaultZone.Visible = .FaultZone.Visible
            Me.btnFaultZone.Enabled = .FaultZone.Enabled

            ' Back-button visibility comes from the controller, not from the state object, while
            ' its Enabled flag still comes from the state object.
            Me.btnGoBack.Visible = _controller.ShouldGoBackBeDisplayed()
            Me.btnGoBack.Enabled = .GoBack.Enabled

            Me.btnNotes.Visible = .MessageCenter.Visible
            Me.btnNotes.Enabled = .MessageCenter.Enabled

            Me.btnData.Visible = .TestHistory.Visible
            Me.btnData.Enabled = .TestHistory.Enabled

            Me.btnTest.Visible = .TestSelection.Visible
            Me.btnTest.Enabled = .TestSelection.Enabled

        End With

    End Sub

    ''' <summary>
    ''' Hiding the panel hides every button added through AddButton at once, without removing them.
    ''' </summary>
    Public Sub HideAuxButtons()
        Me.pnlAuxButtons.Visible = False
    End Sub

    Public Sub ShowAuxButtons()
        Me.pnlAuxButtons.Visible = True
    End Sub

#Region "Button Events"

    Private Sub btnData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnData.Click

        Try

            Me.Cursor = Cursors.WaitCursor

            Me._controller.OpenTestHistory()

        Catch ex As Exception

            Debug.DisplayError(ex)

            ' The cursor is reset before the modal box so the dialog is not shown under a wait
            ' cursor; Finally resets it again in every case.
            Me.Cursor = Cursors.Default
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to view data!") + Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTest.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            ' The back button is shown, and exit hidden, only when the controller reports that the
            ' screen opened.
            Dim hasOpened As Boolean = Me._controller.OpenAssetTestScreen()

            If hasOpened Then
                'need to display the back button
                Me.DisplayBackButton()
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)

            Me.Cursor = Cursors.Default
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to run a test!") + Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnGoBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGoBack.Click

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Guards against a second close starting while CloseTheTopForm is still running.
            If Not _inBackProcess Then

                _inBackProcess = True
                Me._controller.CloseTheTopForm()
                _inBackProcess = False

            End If

        Catch ex As Exception

            ' Reset so a failed close does not block every later back click.
            _inBackProcess = False
            MessageBox.Show(MultiLang.Translate("An error occurred while closing the form!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex)
        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub btnComposeMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnComposeMessage.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            Me._controller.OpenComposeMessage()
        Catch ex As Exception
            Debug.DisplayError(ex)

            Me.Cursor = Cursors.Default
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to create a message!") + Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnFaultZone_Click(sender As Object, e As EventArgs) Handles btnFaultZone.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            Me._controller.OpenFaultZones()

        Catch ex As Exception

            Debug.DisplayError(ex)

            Me.Cursor = Cursors.Default
            MessageBox.Show(MultiLang.Translate("Unable to open the Fault Zones!") + Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnNotes_Click(sender As Object, e As EventArgs) Handles btnNotes.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            Me._controller.OpenMessageCenter()

        Catch ex As Exception

            Debug.DisplayError(ex)

            Me.Cursor = Cursors.Default
            MessageBox.Show(MultiLang.Translate("Unable to open the Message Center!") + Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click

        Try

            ' No wait cursor is set here; a failure shows a fixed translated message without the
            ' exception text.
            Me._controller.CloseMceGold()

        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to close MCEGold"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex)

        End Try

    End Sub

#End Region

#Region "MouseHover Handlers"

    Private Sub btnComposeMessage_MouseHover(sender As Object, e As EventArgs) Handles btnComposeMessage.MouseHover
        ' Tooltip text is translated at hover time, so it follows the current language.
        ToolTip.SetToolTip(sender, MultiLang.Translate("Compose Message"))
    End Sub

    Private Sub btnData_MouseHover(sender As Object, e As EventArgs) Handles btnData.MouseHover
        ToolTip.SetToolTip(sender, MultiLang.Translate("View Asset Test History"))
    End Sub

    Private Sub btnGoBack_MouseHover(sender As Object, e As EventArgs) Handles btnGoBack.MouseHover
        ToolTip.SetToolTip(sender, MultiLang.Translate("Go Back"))
    End Sub

    Private Sub btnNotes_MouseHover(sender As Object, e As EventArgs) Handles btnNotes.MouseHover
        ToolTip.SetToolTip(sender, MultiLang.Translate("Open Message Center"))
    End Sub

    Private Sub btnTest_MouseHover(sender As Object, e As EventArgs) Handles btnTest.MouseHover
        ToolTip.SetToolTip(sender, MultiLang.Translate("Go to Test Selection"))
    End Sub

    Private Sub btnFaultZones_MouseHover(sender As Object, e As EventArgs) Handles btnFaultZone.MouseHover
        ToolTip.SetToolTip(sender, MultiLang.Translate("Go to Fault Zones"))
    End Sub

    Private Sub btnExit_MouseHover(sender As Object, e As EventArgs) Handles btnExit.MouseHover
        ToolTip.SetToolTip(sender, MultiLang.Translate("Exit MCEGold"))
    End Sub

#End Region

#Region "Button Functionality"

    ''' <summary>
    ''' Font and height are matched to the fixed buttons. The icon and hover handler are attached
    ''' only when the Tag is a SimplifiedButtonTag; if the icon lookup throws, the error is logged,
    ''' the handler is skipped, and the button is still added.
    ''' </summary>
    Public Sub AddButton(ByRef buttonToAdd As Button)

        buttonToAdd.Font = Me.DEFAULT_FONT
        ' Added buttons sit on the same row as the fixed buttons, so they take btnComposeMessage's
        ' height.
        buttonToAdd.Height = Me.btnComposeMessage.Height  'all controls are on the same row and form

        'if the tag has actual data, then add the image to the button's text
        Try
            If TypeOf buttonToAdd.Tag Is SimplifiedButtonTag Then

                Dim buttonDataTag As SimplifiedButtonTag = CType(buttonToAdd.Tag, SimplifiedButtonTag)

                Me.AddImageToButton(buttonToAdd, buttonDataTag.SelectedIcon)

                AddHandler buttonToAdd.MouseHover, AddressOf GeneralButtonHandlerFor_MouseHover

            End If

        Catch ex As Exception

            Debug.DisplayError(ex, "Error while attempting to add an icon to the button")

        End Try

        Me.pnlAuxButtons.Controls.Add(buttonToAdd)

    End Sub

    ''' <summary>
    ''' A button that is not on the panel is ignored; removal takes it off the panel and does not
    ''' dispose it.
    ''' </summary>
    Public Sub RemoveButton(ByRef buttonToRemove As Button)

        If Me.pnlAuxButtons.Controls.Contains(buttonToRemove) Then
            Me.pnlAuxButtons.Controls.Remove(buttonToRemove)
        End If

    End Sub

    ''' <summary>
    ''' Attached only by AddButton, so the sender is a button whose tag was a SimplifiedButtonTag
    ''' when it was added; if the tag has since changed type, the cast throws and the error is
    ''' logged.
    ''' </summary>
    Private Sub GeneralButtonHandlerFor_MouseHover(sender As Object, e As EventArgs)

        Try
            ' sender.tag is resolved by late binding because sender is typed as Object.
            ToolTip.SetToolTip(sender, CType(sender.tag, SimplifiedButtonTag).ToolTipText)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

#End Region

End Class
