' Dialog that collects a template name, a description and a default flag, and checks the name and
' the target .xml file before handing these values back to its caller. The caller sets rptDetails
' (and optionally currentSelection), calls forminitialize with the folder, then shows the form.
' Pressing Enter in the name box and clicking OK both run the name checks and the overwrite
' prompt. Once a name is accepted, any existing file with that name has already been deleted, and
' newFileName, FileName, IsDefaultTemplate and txtDescription hold the results. A rejected name or
' a declined overwrite sets DialogResult to None, so the dialog stays open.
Namespace belmemex.report
Public Class FormSaveTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays empty until a name is accepted; newFileName returns it unchanged.
    ''' </summary>
    Private _fname As String = ""
    Private _fpath As String
    Private _IsDefaultTemplate As Boolean
    Private _txtDescription As String
    Private WithEvents TxtBoxProvider As New ErrorProvider
    Private _rd As clsReportDetails
    Private _cs As clsCurrentSelection

    ReadOnly Property newFileName() As String
        Get
            Return _fname
        End Get
    End Property
    ''' <summary>
    ''' Set only when a name is accepted; until then it is False.
    ''' </summary>
    ReadOnly Property IsDefaultTemplate() As Boolean
        Get
            Return _IsDefaultTemplate
        End Get
    End Property
    ''' <summary>
    ''' Copied from the description box only when a name is accepted; until then it is Nothing.
    ''' </summary>
    ReadOnly Property txtDescription() As String
        Get
            Return _txtDescription
        End Get
    End Property

    ''' <summary>
    ''' forminitialize replaces this with its savepath argument, so a value set before that call is
    ''' lost.
    ''' </summary>
    Property TemplateSavePath() As String
        Get
            Return _fpath
        End Get
        Set(ByVal value As String)
            _fpath = value
        End Set
    End Property

    ''' <summary>
    ''' Adds ".xml" to the accepted name, so before any name is accepted it returns just ".xml".
    ''' </summary>
    ReadOnly Property FileName() As String
        Get
            Return _fname & ".xml"
        End Get
    End Property

    Property rptDetails() As clsReportDetails
        Get
            Return _rd
        End Get
        Set(ByVal value As clsReportDetails)
            _rd = value
        End Set
    End Property

    Property currentSelection() As clsCurrentSelection
        Get
            Return _cs
        End Get
        Set(ByVal value As clsCurrentSelection)
            _cs = value
        End Set
    End Property

    ''' <summary>
    ''' Call this only after rptDetails is set, because it reads _rd and throws when that is
    ''' Nothing. The error provider shows its info icon and the list of forbidden characters beside
    ''' the name box from the start, and it never blinks. With the default empty savepath, later
    ''' file paths begin with the separator alone, e.g. "\Weekly.xml".
    ''' </summary>
    Sub forminitialize(Optional ByVal savepath As String = "")

        Me.TxtBoxProvider.BlinkStyle = ErrorBlinkStyle.NeverBlink
        TxtBoxProvider.Icon = My.Resources.InfoCircle
        TxtBoxProvider.SetError(nameBox, Global.belmemex.util.MultiLang.Translate("Invalid characters: ' "" < > | "))
        _fpath = savepath
        ' Or evaluates both flags. The default checkbox is enabled only for single-motor or batch
        ' reports; otherwise its Enabled state is left unchanged.
        If _rd.isSingleMotor Or _rd.isBatch Then
            defaultCB.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Runs the save checks only when the key is Enter (character code 13); every other key passes
    ''' through untouched.
    ''' </summary>
    Private Sub enter_click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nameBox.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If nameBox.Text.EndsWith(e.keychar) Then
                nameBox.Text.Trim(e.KeyChar)
            End If

            ' This accepts any non-empty name without / \ < >. It also applies the same
            ' stringSanitizer check as okB_Click.
            If nameBox.Text.Length > 0 And Not (nameBox.Text.Contains("/") Or nameBox.Text.Contains("\") Or nameBox.Text.Contains(">") Or nameBox.Text.Contains("<")) And stringSanitizer.IsValidString(nameBox.Text) Then
                _fname = nameBox.Text

                ' Example: folder "reports" and name "Weekly" give "reports\Weekly.xml" when the
                ' separator is '\'.
                Dim xmlFile As New System.IO.FileInfo(_fpath & System.IO.Path.DirectorySeparatorChar & _fname & ".xml")

                ' The existing file is deleted only after the user answers Yes. Nothing in this
                ' form writes the new file.
                If (xmlFile.Exists) Then
                    Dim msg As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("A template already exist with the name {0}.{1}Do you want to replace it?", _fname, Environment.NewLine), Global.belmemex.util.MultiLang.Translate("Save As"), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
                    If msg = System.Windows.Forms.DialogResult.Yes Then
                        Try
                            xmlFile.Delete()
                        Catch ex As Exception
                            System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Could not delete template {0}.{1}Error Message : {2}", _fname, Environment.NewLine, ex.Message), Global.belmemex.util.MultiLang.Translate("Save Failed"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                            ' Keeps the dialog open so the user can pick another name.
                            Me.DialogResult = System.Windows.Forms.DialogResult.None
                            Exit Sub
                        End Try
                    Else
                        Me.DialogResult = System.Windows.Forms.DialogResult.None
                        Exit Sub
                    End If
                End If

                _IsDefaultTemplate = defaultCB.Checked
                _txtDescription = TextBoxDescription.Text

                ' A result of OK closes the modal dialog with the accepted values already stored.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else

                ' The message picks the most specific reason: forbidden path characters first,
                ' then a non-empty name that failed stringSanitizer, then an empty name.
                If nameBox.Text.Contains("/") Or nameBox.Text.Contains("\") Or nameBox.Text.Contains(">") Or nameBox.Text.Contains("<") Then
                    System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Template names can not contain '/' or '\' or '<' or '>'"), Global.belmemex.util.MultiLang.Translate("Name Error"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                ElseIf nameBox.Text.Length > 0 Then
                    System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Name entry is invalid"), Global.belmemex.util.MultiLang.Translate("Invalid entry"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Else
                    System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please enter a template name."), "", System.Windows.Forms.MessageBoxButtons.OK)
                End If
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the same steps as the Enter handler but has no / \ &lt; &gt; test. A name that fails
    ''' stringSanitizer is rejected first. On success this handler sets no DialogResult itself.
    ''' </summary>
    Private Sub okB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okB.Click
        If stringSanitizer.IsValidString(nameBox.Text) = False Then
            System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Name entry is invalid"), Global.belmemex.util.MultiLang.Translate("Invalid entry"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End If

        If nameBox.Text.Length > 0 And stringSanitizer.IsValidString(nameBox.Text) Then
            _fname = nameBox.Text

            Dim xmlFile As New System.IO.FileInfo(_fpath & System.IO.Path.DirectorySeparatorChar & _fname & ".xml")

            ' Overwrite prompt as on the Enter path: answering No, or a failed delete, leaves the
            ' dialog open.
            If (xmlFile.Exists) Then
                Dim msg As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("A template already exist with the name {0}.{1}Do you want to replace it?", _fname, Environment.NewLine), Global.belmemex.util.MultiLang.Translate("Save As"), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
                If msg = System.Windows.Forms.DialogResult.Yes Then
                    Try
                        xmlFile.Delete()
                    Catch ex As Exception
                        System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.TranslateFormat("Could not delete template {0}.{1}Error Message : {2}", _fname, Environment.NewLine, ex.Message), Global.belmemex.util.MultiLang.Translate("Save As Failed"), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                        Me.DialogResult = System.Windows.Forms.DialogResult.None
                        Exit Sub
                    End Try
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            End If
            _IsDefaultTemplate = defaultCB.Checked
            _txtDescription = TextBoxDescription.Text
        Else
            ' Reached only for an empty name, because a name that fails stringSanitizer has
            ' already exited above.
            System.Windows.Forms.MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please enter a template name."), "", System.Windows.Forms.MessageBoxButtons.OK)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If
    End Sub
End Class
End Namespace
