Namespace belmemex.assetmanager
Partial Class FormSearch
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSearch))
        Me.bodySC = New System.Windows.Forms.SplitContainer()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader0 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.searchLimitLabel = New System.Windows.Forms.Label()
        Me.lbl_site = New System.Windows.Forms.Label()
        Me.searchResultsLabel = New System.Windows.Forms.Label()
        Me.btnAdvance = New System.Windows.Forms.Button()
        Me.btnNextSearchResult = New System.Windows.Forms.Button()
        Me.btnResetSearch = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.assetNameRB = New System.Windows.Forms.RadioButton()
        Me.userTagRB = New System.Windows.Forms.RadioButton()
        Me.Header = New System.Windows.Forms.Label()
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.containerSC = New System.Windows.Forms.SplitContainer()
        Me.bodySC.Panel1.SuspendLayout()
        Me.bodySC.Panel2.SuspendLayout()
        Me.bodySC.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.containerSC.Panel1.SuspendLayout()
        Me.containerSC.Panel2.SuspendLayout()
        Me.containerSC.SuspendLayout()
        Me.SuspendLayout()
        '
        'bodySC
        '
        resources.ApplyResources(Me.bodySC, "bodySC")
        Me.bodySC.Name = "bodySC"
        '
        'bodySC.Panel1
        '
        Me.bodySC.Panel1.Controls.Add(Me.ListView1)
        resources.ApplyResources(Me.bodySC.Panel1, "bodySC.Panel1")
        '
        'bodySC.Panel2
        '
        Me.bodySC.Panel2.Controls.Add(Me.searchLimitLabel)
        Me.bodySC.Panel2.Controls.Add(Me.lbl_site)
        Me.bodySC.Panel2.Controls.Add(Me.searchResultsLabel)
        Me.bodySC.Panel2.Controls.Add(Me.btnAdvance)
        Me.bodySC.Panel2.Controls.Add(Me.btnNextSearchResult)
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader0, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.FullRowSelect = True
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        resources.ApplyResources(Me.ColumnHeader0, "ColumnHeader0")
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'searchLimitLabel
        '
        resources.ApplyResources(Me.searchLimitLabel, "searchLimitLabel")
        Me.searchLimitLabel.Name = "searchLimitLabel"
        '
        'lbl_site
        '
        resources.ApplyResources(Me.lbl_site, "lbl_site")
        Me.lbl_site.Name = "lbl_site"
        '
        'searchResultsLabel
        '
        resources.ApplyResources(Me.searchResultsLabel, "searchResultsLabel")
        Me.searchResultsLabel.Name = "searchResultsLabel"
        '
        'btnAdvance
        '
        resources.ApplyResources(Me.btnAdvance, "btnAdvance")
        Me.btnAdvance.Name = "btnAdvance"
        '
        'btnNextSearchResult
        '
        resources.ApplyResources(Me.btnNextSearchResult, "btnNextSearchResult")
        Me.btnNextSearchResult.Name = "btnNextSearchResult"
        Me.btnNextSearchResult.UseVisualStyleBackColor = True
        '
        'btnResetSearch
        '
        resources.ApplyResources(Me.btnResetSearch, "btnResetSearch")
        Me.btnResetSearch.Name = "btnResetSearch"
        Me.btnResetSearch.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.assetNameRB)
        Me.GroupBox1.Controls.Add(Me.userTagRB)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'assetNameRB
        '
        resources.ApplyResources(Me.assetNameRB, "assetNameRB")
        Me.assetNameRB.Name = "assetNameRB"
        Me.assetNameRB.TabStop = True
        Me.assetNameRB.UseVisualStyleBackColor = True
        '
        'userTagRB
        '
        resources.ApplyResources(Me.userTagRB, "userTagRB")
        Me.userTagRB.Name = "userTagRB"
        Me.userTagRB.TabStop = True
        Me.userTagRB.UseVisualStyleBackColor = True
        '
        'Header
        '
        resources.ApplyResources(Me.Header, "Header")
        Me.Header.Name = "Header"
        '
        'ButtonSearch
        '
        resources.ApplyResources(Me.ButtonSearch, "ButtonSearch")
        Me.ButtonSearch.Name = "ButtonSearch"
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        '
        'containerSC
        '
        resources.ApplyResources(Me.containerSC, "containerSC")
        Me.containerSC.Name = "containerSC"
        '
        'containerSC.Panel1
        '
        Me.containerSC.Panel1.Controls.Add(Me.Header)
        Me.containerSC.Panel1.Controls.Add(Me.btnResetSearch)
        Me.containerSC.Panel1.Controls.Add(Me.TextBox1)
        Me.containerSC.Panel1.Controls.Add(Me.GroupBox1)
        Me.containerSC.Panel1.Controls.Add(Me.ButtonSearch)
        '
        'containerSC.Panel2
        '
        Me.containerSC.Panel2.Controls.Add(Me.bodySC)
        '
        'FormSearch
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.containerSC)
        Me.MaximizeBox = False
        Me.Name = "FormSearch"
        Me.bodySC.Panel1.ResumeLayout(False)
        Me.bodySC.Panel2.ResumeLayout(False)
        Me.bodySC.Panel2.PerformLayout()
        Me.bodySC.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.containerSC.Panel1.ResumeLayout(False)
        Me.containerSC.Panel1.PerformLayout()
        Me.containerSC.Panel2.ResumeLayout(False)
        Me.containerSC.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSearch As System.Windows.Forms.Button
    Friend WithEvents Header As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAdvance As System.Windows.Forms.Button
    Friend WithEvents userTagRB As System.Windows.Forms.RadioButton
    Friend WithEvents assetNameRB As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNextSearchResult As System.Windows.Forms.Button
    Friend WithEvents btnResetSearch As System.Windows.Forms.Button
    Friend WithEvents lbl_site As System.Windows.Forms.Label
    Friend WithEvents searchResultsLabel As System.Windows.Forms.Label
    Friend WithEvents containerSC As System.Windows.Forms.SplitContainer
    Friend WithEvents bodySC As System.Windows.Forms.SplitContainer
    Friend WithEvents searchLimitLabel As Label
End Class
End Namespace
