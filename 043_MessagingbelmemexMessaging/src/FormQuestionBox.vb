''' <summary>
''' A small dialog that asks whether an attachment should be opened or saved. The caller sets
''' AttachmentFileName and calls forminitialize to show the name in the text box. OK is accepted
''' only after one of the two radio buttons has changed, which records "OPEN" or "SAVE" in
''' FileCondition. OK and Cancel hide the form instead of closing it, so the caller can still read
''' applyClicked and FileCondition afterwards.
''' </summary>
Public Class FormQuestionBox
    Private _attachmentFileName As String = ""
    Private _fileCondition As String = ""
    ''' <summary>
    ''' Set by either radio button's CheckedChanged handler and never reset, so once any option has
    ''' been picked, OK is accepted from then on.
    ''' </summary>
    Private _isFired As Boolean = False
    Private _applyClicked As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Property AttachmentFileName() As String
        Get
            Return _attachmentFileName
        End Get
        Set(ByVal Value As String)
            _attachmentFileName = Value
        End Set
    End Property

    Public Property applyClicked() As Boolean
        Get
            Return _applyClicked
        End Get
        Set(ByVal Value As Boolean)
            _applyClicked = Value
        End Set
    End Property

    Public Property FileCondition() As String
        Get
            Return _fileCondition
        End Get
        Set(ByVal Value As String)
            _fileCondition = Value
        End Set
    End Property


    #Region "Application"
    ''' <summary>
    ''' Must run after AttachmentFileName has been set; otherwise the text box shows the empty
    ''' default.
    ''' </summary>
    Public Sub forminitialize() ' Routine to initialize the UI Layer
        txtFileName.Text = _attachmentFileName
    End Sub
    #End Region


    #Region "Controls"

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Without a prior radio choice, the dialog stays open and only shows a translated prompt,
        ' so applyClicked keeps its previous value.
        If _isFired = True Then
            _applyClicked = True
            Me.Hide()
        Else
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select ""Open"", ""Save"" or ""Cancel""."), Global.belmemex.util.MultiLang.Translate("Invalid Selection"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        ' Cleared so a True left over from an earlier OK does not carry over; FileCondition keeps
        ' whatever value was last recorded.
        _applyClicked = False
        Me.Hide()
    End Sub

    Private Sub RadioButtonOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonOpen.CheckedChanged
        ' CheckedChanged runs on any change of the checked state, so this flag is set as soon as
        ' the option changes.
        _isFired = True
        _fileCondition = "OPEN"
    End Sub

    Private Sub RadioButtonSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSave.CheckedChanged
        _isFired = True
        _fileCondition = "SAVE"
    End Sub
#End Region


#Region "Override routines"

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Fixed screen coordinates are applied after the base load, replacing whatever position
        ' was computed before.
        Left = 400
        Top = 330
    End Sub
    #End Region

End Class
