Imports belmemex.util
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSearchOptions
    Inherits BelmemexForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSearchOptions))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblResultsNumber = New System.Windows.Forms.Label()
        Me.cbResultsCount = New System.Windows.Forms.ComboBox()
        Me.lblResultsDescription = New System.Windows.Forms.Label()
        Me.cbLimitResults = New System.Windows.Forms.CheckBox()
        Me.cbSiteList = New System.Windows.Forms.ComboBox()
        Me.worktStationTab = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbBoth = New System.Windows.Forms.RadioButton()
        Me.rbAssetId = New System.Windows.Forms.RadioButton()
        Me.rbAssetName = New System.Windows.Forms.RadioButton()
        Me.cbLimitToExact = New System.Windows.Forms.CheckBox()
        Me.lblWorkStationSettings = New System.Windows.Forms.Label()
        Me.cbOnScreenKeyboard = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbShowAllSites = New System.Windows.Forms.RadioButton()
        Me.rbHideAllSites = New System.Windows.Forms.RadioButton()
        Me.gboxCreateMessageAfterTest = New System.Windows.Forms.GroupBox()
        Me.rbNeverPromptTestMessage = New System.Windows.Forms.RadioButton()
        Me.rbAlwaysPromptTestMessage = New System.Windows.Forms.RadioButton()
        Me.gboxStandAlone = New System.Windows.Forms.GroupBox()
        Me.rbAlwaysPrompt = New System.Windows.Forms.RadioButton()
        Me.rbNeverDetach = New System.Windows.Forms.RadioButton()
        Me.rbAlwaysDetach = New System.Windows.Forms.RadioButton()
        Me.gboxDefaultSaveLocation = New System.Windows.Forms.GroupBox()
        Me.btnBrowseForDefLocation = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.tboxDefaultSaveLocation = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbFahrenheit = New System.Windows.Forms.RadioButton()
        Me.rbCelsius = New System.Windows.Forms.RadioButton()
        Me.GroupBox3.SuspendLayout()
        Me.worktStationTab.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gboxCreateMessageAfterTest.SuspendLayout()
        Me.gboxStandAlone.SuspendLayout()
        Me.gboxDefaultSaveLocation.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblResultsNumber)
        Me.GroupBox3.Controls.Add(Me.cbResultsCount)
        Me.GroupBox3.Controls.Add(Me.lblResultsDescription)
        Me.GroupBox3.Controls.Add(Me.cbLimitResults)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'lblResultsNumber
        '
        resources.ApplyResources(Me.lblResultsNumber, "lblResultsNumber")
        Me.lblResultsNumber.Name = "lblResultsNumber"
        '
        'cbResultsCount
        '
        Me.cbResultsCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cbResultsCount, "cbResultsCount")
        Me.cbResultsCount.FormattingEnabled = True
        Me.cbResultsCount.Items.AddRange(New Object() {resources.GetString("cbResultsCount.Items"), resources.GetString("cbResultsCount.Items1"), resources.GetString("cbResultsCount.Items2"), resources.GetString("cbResultsCount.Items3"), resources.GetString("cbResultsCount.Items4")})
        Me.cbResultsCount.Name = "cbResultsCount"
        '
        'lblResultsDescription
        '
        resources.ApplyResources(Me.lblResultsDescription, "lblResultsDescription")
        Me.lblResultsDescription.Name = "lblResultsDescription"
        '
        'cbLimitResults
        '
        resources.ApplyResources(Me.cbLimitResults, "cbLimitResults")
        Me.cbLimitResults.Name = "cbLimitResults"
        Me.cbLimitResults.UseVisualStyleBackColor = True
        '
        'cbSiteList
        '
        Me.cbSiteList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSiteList.FormattingEnabled = True
        resources.ApplyResources(Me.cbSiteList, "cbSiteList")
        Me.cbSiteList.Name = "cbSiteList"
        '
        'worktStationTab
        '
        resources.ApplyResources(Me.worktStationTab, "worktStationTab")
        Me.worktStationTab.Controls.Add(Me.TabPage1)
        Me.worktStationTab.Controls.Add(Me.TabPage2)
        Me.worktStationTab.Controls.Add(Me.TabPage3)
        Me.worktStationTab.Name = "worktStationTab"
        Me.worktStationTab.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.cbLimitToExact)
        Me.TabPage2.Controls.Add(Me.lblWorkStationSettings)
        Me.TabPage2.Controls.Add(Me.cbOnScreenKeyboard)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbBoth)
        Me.GroupBox5.Controls.Add(Me.rbAssetId)
        Me.GroupBox5.Controls.Add(Me.rbAssetName)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'rbBoth
        '
        resources.ApplyResources(Me.rbBoth, "rbBoth")
        Me.rbBoth.Name = "rbBoth"
        Me.rbBoth.TabStop = True
        Me.rbBoth.UseVisualStyleBackColor = True
        '
        'rbAssetId
        '
        resources.ApplyResources(Me.rbAssetId, "rbAssetId")
        Me.rbAssetId.Name = "rbAssetId"
        Me.rbAssetId.TabStop = True
        Me.rbAssetId.UseVisualStyleBackColor = True
        '
        'rbAssetName
        '
        resources.ApplyResources(Me.rbAssetName, "rbAssetName")
        Me.rbAssetName.Name = "rbAssetName"
        Me.rbAssetName.TabStop = True
        Me.rbAssetName.UseVisualStyleBackColor = True
        '
        'cbLimitToExact
        '
        resources.ApplyResources(Me.cbLimitToExact, "cbLimitToExact")
        Me.cbLimitToExact.Name = "cbLimitToExact"
        Me.cbLimitToExact.UseVisualStyleBackColor = True
        '
        'lblWorkStationSettings
        '
        Me.lblWorkStationSettings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.lblWorkStationSettings, "lblWorkStationSettings")
        Me.lblWorkStationSettings.Name = "lblWorkStationSettings"
        '
        'cbOnScreenKeyboard
        '
        resources.ApplyResources(Me.cbOnScreenKeyboard, "cbOnScreenKeyboard")
        Me.cbOnScreenKeyboard.Name = "cbOnScreenKeyboard"
        Me.cbOnScreenKeyboard.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbSiteList)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.gboxCreateMessageAfterTest)
        Me.TabPage3.Controls.Add(Me.gboxStandAlone)
        Me.TabPage3.Controls.Add(Me.gboxDefaultSaveLocation)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.rbShowAllSites)
        Me.GroupBox2.Controls.Add(Me.rbHideAllSites)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'rbShowAllSites
        '
        resources.ApplyResources(Me.rbShowAllSites, "rbShowAllSites")
        Me.rbShowAllSites.Name = "rbShowAllSites"
        Me.rbShowAllSites.Tag = "1"
        Me.rbShowAllSites.UseVisualStyleBackColor = True
        '
        'rbHideAllSites
        '
        resources.ApplyResources(Me.rbHideAllSites, "rbHideAllSites")
        Me.rbHideAllSites.Checked = True
        Me.rbHideAllSites.Name = "rbHideAllSites"
        Me.rbHideAllSites.TabStop = True
        Me.rbHideAllSites.Tag = "0"
        Me.rbHideAllSites.UseVisualStyleBackColor = True
        '
        'gboxCreateMessageAfterTest
        '
        resources.ApplyResources(Me.gboxCreateMessageAfterTest, "gboxCreateMessageAfterTest")
        Me.gboxCreateMessageAfterTest.Controls.Add(Me.rbNeverPromptTestMessage)
        Me.gboxCreateMessageAfterTest.Controls.Add(Me.rbAlwaysPromptTestMessage)
        Me.gboxCreateMessageAfterTest.Name = "gboxCreateMessageAfterTest"
        Me.gboxCreateMessageAfterTest.TabStop = False
        '
        'rbNeverPromptTestMessage
        '
        resources.ApplyResources(Me.rbNeverPromptTestMessage, "rbNeverPromptTestMessage")
        Me.rbNeverPromptTestMessage.Name = "rbNeverPromptTestMessage"
        Me.rbNeverPromptTestMessage.Tag = "1"
        Me.rbNeverPromptTestMessage.UseVisualStyleBackColor = True
        '
        'rbAlwaysPromptTestMessage
        '
        resources.ApplyResources(Me.rbAlwaysPromptTestMessage, "rbAlwaysPromptTestMessage")
        Me.rbAlwaysPromptTestMessage.Checked = True
        Me.rbAlwaysPromptTestMessage.Name = "rbAlwaysPromptTestMessage"
        Me.rbAlwaysPromptTestMessage.TabStop = True
        Me.rbAlwaysPromptTestMessage.Tag = "0"
        Me.rbAlwaysPromptTestMessage.UseVisualStyleBackColor = True
        '
        'gboxStandAlone
        '
        resources.ApplyResources(Me.gboxStandAlone, "gboxStandAlone")
        Me.gboxStandAlone.Controls.Add(Me.rbAlwaysPrompt)
        Me.gboxStandAlone.Controls.Add(Me.rbNeverDetach)
        Me.gboxStandAlone.Controls.Add(Me.rbAlwaysDetach)
        Me.gboxStandAlone.Name = "gboxStandAlone"
        Me.gboxStandAlone.TabStop = False
        '
        'rbAlwaysPrompt
        '
        resources.ApplyResources(Me.rbAlwaysPrompt, "rbAlwaysPrompt")
        Me.rbAlwaysPrompt.Checked = True
        Me.rbAlwaysPrompt.Name = "rbAlwaysPrompt"
        Me.rbAlwaysPrompt.TabStop = True
        Me.rbAlwaysPrompt.Tag = "2"
        Me.rbAlwaysPrompt.UseVisualStyleBackColor = True
        '
        'rbNeverDetach
        '
        resources.ApplyResources(Me.rbNeverDetach, "rbNeverDetach")
        Me.rbNeverDetach.Name = "rbNeverDetach"
        Me.rbNeverDetach.Tag = "1"
        Me.rbNeverDetach.UseVisualStyleBackColor = True
        '
        'rbAlwaysDetach
        '
        resources.ApplyResources(Me.rbAlwaysDetach, "rbAlwaysDetach")
        Me.rbAlwaysDetach.Name = "rbAlwaysDetach"
        Me.rbAlwaysDetach.Tag = "0"
        Me.rbAlwaysDetach.UseVisualStyleBackColor = True
        '
        'gboxDefaultSaveLocation
        '
        resources.ApplyResources(Me.gboxDefaultSaveLocation, "gboxDefaultSaveLocation")
        Me.gboxDefaultSaveLocation.Controls.Add(Me.btnBrowseForDefLocation)
        Me.gboxDefaultSaveLocation.Controls.Add(Me.Button2)
        Me.gboxDefaultSaveLocation.Controls.Add(Me.tboxDefaultSaveLocation)
        Me.gboxDefaultSaveLocation.Name = "gboxDefaultSaveLocation"
        Me.gboxDefaultSaveLocation.TabStop = False
        '
        'btnBrowseForDefLocation
        '
        resources.ApplyResources(Me.btnBrowseForDefLocation, "btnBrowseForDefLocation")
        Me.btnBrowseForDefLocation.Name = "btnBrowseForDefLocation"
        Me.btnBrowseForDefLocation.UseVisualStyleBackColor = True
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'tboxDefaultSaveLocation
        '
        resources.ApplyResources(Me.tboxDefaultSaveLocation, "tboxDefaultSaveLocation")
        Me.tboxDefaultSaveLocation.Name = "tboxDefaultSaveLocation"
        '
        'GroupBox4
        '
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Controls.Add(Me.rbFahrenheit)
        Me.GroupBox4.Controls.Add(Me.rbCelsius)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'rbFahrenheit
        '
        resources.ApplyResources(Me.rbFahrenheit, "rbFahrenheit")
        Me.rbFahrenheit.Name = "rbFahrenheit"
        Me.rbFahrenheit.Tag = "1"
        Me.rbFahrenheit.UseVisualStyleBackColor = True
        '
        'rbCelsius
        '
        resources.ApplyResources(Me.rbCelsius, "rbCelsius")
        Me.rbCelsius.Checked = True
        Me.rbCelsius.Name = "rbCelsius"
        Me.rbCelsius.TabStop = True
        Me.rbCelsius.Tag = "0"
        Me.rbCelsius.UseVisualStyleBackColor = True
        '
        'FormSearchOptions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.worktStationTab)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Name = "FormSearchOptions"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.worktStationTab.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.gboxCreateMessageAfterTest.ResumeLayout(False)
        Me.gboxCreateMessageAfterTest.PerformLayout()
        Me.gboxStandAlone.ResumeLayout(False)
        Me.gboxStandAlone.PerformLayout()
        Me.gboxDefaultSaveLocation.ResumeLayout(False)
        Me.gboxDefaultSaveLocation.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblResultsNumber As System.Windows.Forms.Label
    Friend WithEvents cbResultsCount As System.Windows.Forms.ComboBox
    Friend WithEvents lblResultsDescription As System.Windows.Forms.Label
    Friend WithEvents cbLimitResults As System.Windows.Forms.CheckBox
    Friend WithEvents worktStationTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbOnScreenKeyboard As System.Windows.Forms.CheckBox
    Friend WithEvents lblWorkStationSettings As Windows.Forms.Label
    Friend WithEvents GroupBox5 As Windows.Forms.GroupBox
    Friend WithEvents rbBoth As Windows.Forms.RadioButton
    Friend WithEvents rbAssetId As Windows.Forms.RadioButton
    Friend WithEvents rbAssetName As Windows.Forms.RadioButton
    Friend WithEvents cbLimitToExact As Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As Windows.Forms.TabPage
    Friend WithEvents gboxDefaultSaveLocation As Windows.Forms.GroupBox
    Friend WithEvents tboxDefaultSaveLocation As Windows.Forms.TextBox
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents gboxStandAlone As Windows.Forms.GroupBox
    Friend WithEvents btnBrowseForDefLocation As Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As Windows.Forms.FolderBrowserDialog
    Friend WithEvents rbAlwaysPrompt As Windows.Forms.RadioButton
    Friend WithEvents rbNeverDetach As Windows.Forms.RadioButton
    Friend WithEvents rbAlwaysDetach As Windows.Forms.RadioButton
    Friend WithEvents gboxCreateMessageAfterTest As Windows.Forms.GroupBox
    Friend WithEvents rbNeverPromptTestMessage As Windows.Forms.RadioButton
    Friend WithEvents rbAlwaysPromptTestMessage As Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents rbShowAllSites As Windows.Forms.RadioButton
    Friend WithEvents rbHideAllSites As Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As Windows.Forms.GroupBox
    Friend WithEvents rbFahrenheit As Windows.Forms.RadioButton
    Friend WithEvents rbCelsius As Windows.Forms.RadioButton
    Friend WithEvents cbSiteList As Windows.Forms.ComboBox
End Class
