' Collects a company name and a six-segment license key, validates them through
' LicenseKeyValidation, and on success copies the results into the main form and shows its Next
' button. The constructor attaches shared keystroke handlers to the six segment boxes and fills
' the fields from a saved XML file. Typing, pasting or editing the company name all end in the
' same completeness check, which calls keySubmit as soon as every segment is filled. Every submit
' path and most cursor handlers use MainForm, so the caller must set it before the user can
' interact with the form.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms.ToolTip

Public Class FormLicenseKey
    Public Licensee As String
    Public EnteredLicenseKey As String
    ''' <summary>
    ''' Owning window: submits write their results into it, and the hover handlers change its cursor
    ''' rather than this form's cursor.
    ''' </summary>
    Public MainForm As ObroTo
    Public isUpdate As Boolean = False

    ''' <summary>
    ''' Drops the reference to the main form before closing and disposing, so this form no longer
    ''' points at it.
    ''' </summary>
    Public Sub CloseForm()
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub pbSubmit_MouseEnter(sender As Object, e As EventArgs)
        MainForm.Cursor = Cursors.Hand
    End Sub

    Private Sub pbSubmit_MouseLeave(sender As Object, e As EventArgs)
        ' Any exception from setting the main form's cursor is swallowed here.
        Try
            MainForm.Cursor = Cursors.Default
        Catch ex As Exception

        End Try

    End Sub

    Private Sub FormLicenseKey_Load(sender As Object, e As EventArgs) Handles Me.Load
        TextCompanyName.Focus()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler textSeg1.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg2.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg3.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg4.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg5.KeyPress, AddressOf SegKeyPress
        AddHandler textSeg6.KeyPress, AddressOf SegKeyPress

        AddHandler textSeg1.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg2.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg3.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg4.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg5.KeyUp, AddressOf SegKeyUp
        AddHandler textSeg6.KeyUp, AddressOf SegKeyUp

        ' Puts the company name first in the tab order.
        TextCompanyName.TabIndex = 0

        ' Runs while MainForm is still unset.
        loadLKInfo()

    End Sub

    ''' <summary>
    ''' Shared KeyPress filter for all six segment boxes.
    ''' </summary>
    Private Sub SegKeyPress(sender As Object, e As KeyPressEventArgs)
        ' Character 22 is what Ctrl+V produces in KeyPress.
        If e.KeyChar = Convert.ToChar(22) Then ' Handle Ctrl-V
            pasteKey()

        Else
            ' The character is uppercased and encoded as ASCII; a non-ASCII character encodes as
            ' '?' (63), so it falls outside every allowed range below and is rejected.
            Dim charvalue As Byte() = System.Text.Encoding.ASCII.GetBytes(UCase(e.KeyChar))

            ' Allows 0-9 (48-57), A-Z (65-90) and backspace (8). For example, typing 'b' becomes
            ' 'B' (66) and is accepted, while '-' (45) is blocked by setting Handled.
            If (charvalue(0) >= 48 And charvalue(0) <= 57) Or (charvalue(0) >= 65 And charvalue(0) <= 90) Or (charvalue(0) = 8) Then
                e.KeyChar = UCase(e.KeyChar)
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves focus on after a box reaches five characters, then checks whether the whole entry is
    ''' complete.
    ''' </summary>
    Private Sub SegKeyUp(sender As Object, e As KeyEventArgs)
        ' A Tag of 0 means the box has not yet advanced focus. Setting it to 1 below means later
        ' edits to a full box do not make focus jump again.
        If sender.textlength >= 5 And sender.tag = 0 Then
            ' The box's TabIndex picks the next box: 1 to 5 move to textSeg2 to textSeg6. Any
            ' other value, such as the last box, moves nowhere but still sets the Tag. For
            ' example, typing "AB12C" into a box with TabIndex 1 focuses textSeg2.
            Dim currentIndex As Byte = sender.tabindex
            Select Case currentIndex
                Case 1
                    textSeg2.Focus()
                    Exit Select
                Case 2
                    textSeg3.Focus()
                    Exit Select
                Case 3
                    textSeg4.Focus()
                    Exit Select
                Case 4
                    textSeg5.Focus()
                    Exit Select
                Case 5
                    textSeg6.Focus()
                    Exit Select
            End Select
            sender.tag = 1
        End If

        If isKeyEntryComplete() Then
            keySubmit()
        End If
    End Sub

    ''' <summary>
    ''' A TextBox in PanelChild counts as finished if its Tag is no longer 0, or if its text is
    ''' exactly 5 characters. An empty company name makes the entry incomplete regardless of the
    ''' segments.
    ''' </summary>
    Private Function isKeyEntryComplete() As Boolean
        Dim isComplete As Boolean = True

        If TextCompanyName.Text <> "" Then
            For Each aControl As Control In PanelChild.Controls
                If aControl.GetType Is GetType(TextBox) Then
                    If aControl.Tag = 0 Then
                        If aControl.Text.Length <> 5 Then
                            isComplete = False
                            Exit For
                        End If

                    End If
                End If
            Next
        Else
            isComplete = False
        End If

        Return isComplete
    End Function

    Public Sub loadLKInfo()
        ' Looks for the saved key file next to the application executable. A missing file leaves
        ' all fields empty.
        Dim filename As String = Path.Combine(Application.StartupPath, "licensekey_info.xml")

        If File.Exists(filename) Then
            Try
                Dim set1 As New DataSet
                Dim settings As New XmlReaderSettings
                ' Rejects DTDs and resolves no external resources while reading the file.
                settings.DtdProcessing = DtdProcessing.Prohibit
                settings.XmlResolver = Nothing
                Using reader As XmlReader = XmlReader.Create(filename, settings)
                    set1.ReadXml(reader)
                End Using

                ' Only the first row of the "key" table is used, read from columns company and
                ' seg_1 to seg_6. A missing table or column, or malformed XML, throws and is
                ' swallowed by the empty Catch, keeping whatever text was already set.
                If set1.Tables("key").Rows.Count > 0 Then
                    Dim keyDR As DataRow = set1.Tables("key").Rows(0)
                    ' The company name is set first, so the TextChanged completeness check it
                    ' triggers sees the segments still empty and does not submit.
                    TextCompanyName.Text = keyDR("company")
                    textSeg1.Text = keyDR("seg_1")
                    textSeg2.Text = keyDR("seg_2")
                    textSeg3.Text = keyDR("seg_3")
                    textSeg4.Text = keyDR("seg_4")
                    textSeg5.Text = keyDR("seg_5")
                    textSeg6.Text = keyDR("seg_6")

                    keyDR = Nothing
                End If

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Validates the key like keySubmit does, but without the operating-system check, the options
    ''' dialog or the check-mark image.
    ''' </summary>
    Private Sub pbSubmit_Click(sender As Object, e As EventArgs) Handles pbSubmit.Click

        Dim ob As New updater.installations

        MainForm.Cursor = Cursors.WaitCursor
        MainForm.nextPB.Visible = False

        Licensee = TextCompanyName.Text.Trim
        ' Joins the segments with hyphens, e.g. "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE-FFFFF".
        EnteredLicenseKey = textSeg1.Text & "-" & textSeg2.Text & "-" & textSeg3.Text & "-" & textSeg4.Text & "-" & textSeg5.Text & "-" & textSeg6.Text
        Dim LKProcess As New LicenseKeyValidation

        LKProcess._licensee = Licensee
        LKProcess._licenseKey = EnteredLicenseKey
        LKProcess._appInfo = MainForm._appInfo

        LKProcess.MainForm = MainForm

        Dim keyType As KeyCommon.KeyType
        Dim KeyInfo As KeyCommon.MCEGoldKeyInfo
        Dim errorReason As String = ""
        ' KeyInfo and errorReason are read after this call, so the code relies on keyValidation to
        ' set them.
        If LKProcess.keyValidation(keyType, KeyInfo, errorReason) Then

            MainForm._coName = Licensee
            MainForm._licenseKey = EnteredLicenseKey
            MainForm._licenseKeyInfo = KeyInfo
            MainForm._appInfo.appmode = KeyInfo.AppMode
            MainForm._appMode = KeyInfo.AppMode
            MainForm.nextPB.Visible = True
            lblLicenseKeyDiscription.Text = "The License Key has been validated successfully" & Environment.NewLine & "Please click on the ""Next"" button to continue."
        Else
            lblLicenseKeyDiscription.Text = errorReason
        End If

        MainForm.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Shared submit path for typing, pasting and company-name edits. It can run many times per
    ''' session, because every completing edit validates again.
    ''' </summary>
    Private Sub keySubmit()
        Dim ob As New updater.installations

        MainForm.Cursor = Cursors.WaitCursor
        MainForm.nextPB.Visible = False

        Licensee = TextCompanyName.Text.Trim
        EnteredLicenseKey = textSeg1.Text & "-" & textSeg2.Text & "-" & textSeg3.Text & "-" & textSeg4.Text & "-" & textSeg5.Text & "-" & textSeg6.Text
        Dim LKProcess As New LicenseKeyValidation

        LKProcess._licensee = Licensee
        LKProcess._licenseKey = EnteredLicenseKey
        LKProcess._appInfo = MainForm._appInfo

        LKProcess.MainForm = MainForm

        Dim keyType As KeyCommon.KeyType
        Dim KeyInfo As KeyCommon.MCEGoldKeyInfo
        Dim errorReason As String = ""
        If LKProcess.keyValidation(keyType, KeyInfo, errorReason) Then

            MainForm._coName = Licensee
            MainForm._licenseKey = EnteredLicenseKey
            MainForm._licenseKeyInfo = KeyInfo
            MainForm._appInfo.appmode = KeyInfo.AppMode
            MainForm._appMode = KeyInfo.AppMode
            LKProcess.isValidOperatingSystem(MainForm._appInfo)
            ' Only the eac app mode asks for extra options, passing the enterprise id taken from
            ' the validated key.
            If MainForm._appMode = KeyCommon.MCEGoldAppMode.eac Then
                ShowOptionsForm(KeyInfo.EnterpriseId.ToString)
            End If
            MainForm.nextPB.Visible = True
            checkPB.Visible = True
            lblLicenseKeyDiscription.Text = "The License Key has been validated successfully" & Environment.NewLine & "Please click on the ""Next"" button to continue."
        Else
            ' Hides the check mark so an earlier success is not still shown after a failed
            ' attempt.
            checkPB.Visible = False
            lblLicenseKeyDiscription.Text = errorReason
        End If

        MainForm.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes the alias, enterprise id and uuid to the main form only when the dialog returns OK.
    ''' On any other result, the main form's earlier eac values stay as they were.
    ''' </summary>
    Private Sub ShowOptionsForm(keyEntID As String)
        Dim fm As New EACOptions
        If fm.ShowDialog = DialogResult.OK Then
            MainForm._eacAlias = fm.name
            MainForm._eacEnterpriseID = keyEntID
            MainForm._eacUUID = fm.uuid
        End If

    End Sub

    Private Sub pasteKeyBT_Click(sender As Object, e As EventArgs) Handles pasteKeyBT.Click
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
            Dim licenseKeyText As String = Clipboard.GetText()
            licenseKeyText = licenseKeyText.Trim

            ' Needs exactly six hyphen-separated parts after trimming. For example,
            ' "ABCDE-12345-FGHIJ-67890-KLMNO-PQRST" fills all boxes, while a key with five hyphens
            ' missing gives fewer parts and shows the length message.
            Dim licenseText As String() = licenseKeyText.Split(New Char() {"-"c})
            If licenseText.Length = 6 Then
                Dim _count As Integer = 0
                For Each e1 As String In licenseText
                    ' Pasted parts skip the keystroke filter and are written unchanged. Their Tags
                    ' stay as they were, so a part still tagged 0 must be exactly 5 characters for
                    ' the entry to count as complete.
                    pastKeyToKeySegmentTextBox(licenseText(_count), _count)
                    _count += 1
                Next

            Else
                MessageBox.Show("Invalid Key length")
            End If


        Else
            MessageBox.Show("No data in clip board, please copy license text")
        End If

        ' Runs whether or not the paste succeeded, so a complete key typed earlier is still
        ' submitted.
        If TextCompanyName.Text <> "" Then
            If isKeyEntryComplete() Then
                keySubmit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+V path from the segment boxes; it uses the same split-and-fill rules as the paste
    ''' button.
    ''' </summary>
    Private Sub pasteKey()
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
            Dim licenseKeyText As String = Clipboard.GetText()
            licenseKeyText = licenseKeyText.Trim

            Dim licenseText As String() = licenseKeyText.Split(New Char() {"-"c})
            If licenseText.Length = 6 Then
                Dim _count As Integer = 0
                For Each e1 As String In licenseText
                    pastKeyToKeySegmentTextBox(licenseText(_count), _count)
                    _count += 1
                Next

            Else
                MessageBox.Show("Invalid Key length")
            End If


        Else
            MessageBox.Show("No data in clip board, please copy license text")
        End If

        If TextCompanyName.Text <> "" Then
            If isKeyEntryComplete() Then
                keySubmit()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Maps a part's position 0-5 to textSeg1-textSeg6. Other positions are ignored.
    ''' </summary>
    Private Sub pastKeyToKeySegmentTextBox(segmentText As String, segmentId As Integer)
        Select Case segmentId
            Case 0
                textSeg1.Text = segmentText
            Case 1
                textSeg2.Text = segmentText
            Case 2
                textSeg3.Text = segmentText
            Case 3
                textSeg4.Text = segmentText
            Case 4
                textSeg5.Text = segmentText
            Case 5
                textSeg6.Text = segmentText
        End Select
    End Sub

    Private Sub pbSubmit_MouseEnter_1(sender As Object, e As EventArgs) Handles pbSubmit.MouseEnter
        MainForm.Cursor = Cursors.Hand
    End Sub

    Private Sub pasteKeyBT_MouseEnter(sender As Object, e As EventArgs) Handles pasteKeyBT.MouseEnter
        MainForm.Cursor = Cursors.Hand
    End Sub

    Private Sub pbSubmit_MouseLeave_1(sender As Object, e As EventArgs) Handles pbSubmit.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub

    Private Sub pasteKeyBT_MouseLeave(sender As Object, e As EventArgs) Handles pasteKeyBT.MouseLeave
        MainForm.Cursor = Cursors.Default
    End Sub


    Private Sub licenseKeyTB_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub licenseKeyPasteBT_Click(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' Each edit to the company name runs the completeness check, so changing the name after a full
    ''' key is entered validates again on every keystroke.
    ''' </summary>
    Private Sub TextCompanyName_TextChanged(sender As Object, e As EventArgs) Handles TextCompanyName.TextChanged
        If TextCompanyName.Text <> "" Then
            If isKeyEntryComplete() Then
                keySubmit()
            End If
        End If

    End Sub

End Class
