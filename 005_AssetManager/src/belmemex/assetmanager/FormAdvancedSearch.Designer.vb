Namespace belmemex.assetmanager
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAdvancedSearch
    Inherits Global.belmemex.util.BelmemexForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAdvancedSearch))
        Me.GroupBoxNamePlate = New System.Windows.Forms.GroupBox()
        Me.pnlCriticality = New System.Windows.Forms.Panel()
        Me.cbCritGreater = New System.Windows.Forms.CheckBox()
        Me.cbCritEqual = New System.Windows.Forms.CheckBox()
        Me.cbCritLess = New System.Windows.Forms.CheckBox()
        Me.txtCriticality = New System.Windows.Forms.TextBox()
        Me.lblCriticality = New System.Windows.Forms.Label()
        Me.lblLessGreater3 = New System.Windows.Forms.Label()
        Me.pnl_NP_NC = New System.Windows.Forms.Panel()
        Me.txtModelNumber = New System.Windows.Forms.TextBox()
        Me.txtFrame = New System.Windows.Forms.TextBox()
        Me.txtSerialNumber = New System.Windows.Forms.TextBox()
        Me.LabelGreaterThan = New System.Windows.Forms.Label()
        Me.ComboBoxManufacturer = New System.Windows.Forms.ComboBox()
        Me.ComboBoxAssetType = New System.Windows.Forms.ComboBox()
        Me.LabelFrame = New System.Windows.Forms.Label()
        Me.LabelSerialNumber = New System.Windows.Forms.Label()
        Me.LabelModelNumber = New System.Windows.Forms.Label()
        Me.LabelManufacturer = New System.Windows.Forms.Label()
        Me.LabelAssetType = New System.Windows.Forms.Label()
        Me.lblAssetSection = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboAssetSection = New System.Windows.Forms.ComboBox()
        Me.ComboBoxTestType = New System.Windows.Forms.ComboBox()
        Me.gbTest = New System.Windows.Forms.GroupBox()
        Me.pnlMainTestData = New System.Windows.Forms.Panel()
        Me.pnlNumData2 = New System.Windows.Forms.Panel()
        Me.gbTestData = New System.Windows.Forms.GroupBox()
        Me.pnlNumData1 = New System.Windows.Forms.Panel()
        Me.lblLessGreater2 = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.cbNotAssigned = New System.Windows.Forms.CheckBox()
        Me.cbGood = New System.Windows.Forms.CheckBox()
        Me.cbObserve = New System.Windows.Forms.CheckBox()
        Me.cbCaution = New System.Windows.Forms.CheckBox()
        Me.cbSevere = New System.Windows.Forms.CheckBox()
        Me.rbMatchAllTestData = New System.Windows.Forms.RadioButton()
        Me.rbMatchAnyTestData = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.useDateCB = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtpTestDate = New System.Windows.Forms.DateTimePicker()
        Me.RadioButtonNotTested = New System.Windows.Forms.RadioButton()
        Me.RadioButtonTested = New System.Windows.Forms.RadioButton()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.ButtonClearCriteria = New System.Windows.Forms.Button()
        Me.lblsite = New System.Windows.Forms.Label()
        Me.resultsCounterLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.searchSiteOnlyCB = New System.Windows.Forms.CheckBox()
        Me.gbDriveOnAsset = New System.Windows.Forms.GroupBox()
        Me.tbDriveVoltage = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.tbDriveSerial = New System.Windows.Forms.TextBox()
        Me.tbDriveAssetID = New System.Windows.Forms.TextBox()
        Me.tbDriveManufacturer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.hasDriveDB = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBoxNamePlate.SuspendLayout()
        Me.pnlCriticality.SuspendLayout()
        Me.gbTest.SuspendLayout()
        Me.pnlMainTestData.SuspendLayout()
        Me.gbTestData.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbDriveOnAsset.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxNamePlate
        '
        Me.GroupBoxNamePlate.Controls.Add(Me.pnlCriticality)
        Me.GroupBoxNamePlate.Controls.Add(Me.lblLessGreater3)
        Me.GroupBoxNamePlate.Controls.Add(Me.pnl_NP_NC)
        Me.GroupBoxNamePlate.Controls.Add(Me.txtModelNumber)
        Me.GroupBoxNamePlate.Controls.Add(Me.txtFrame)
        Me.GroupBoxNamePlate.Controls.Add(Me.txtSerialNumber)
        Me.GroupBoxNamePlate.Controls.Add(Me.LabelGreaterThan)
        Me.GroupBoxNamePlate.Controls.Add(Me.ComboBoxManufacturer)
        Me.GroupBoxNamePlate.Controls.Add(Me.ComboBoxAssetType)
        Me.GroupBoxNamePlate.Controls.Add(Me.LabelFrame)
        Me.GroupBoxNamePlate.Controls.Add(Me.LabelSerialNumber)
        Me.GroupBoxNamePlate.Controls.Add(Me.LabelModelNumber)
        Me.GroupBoxNamePlate.Controls.Add(Me.LabelManufacturer)
        Me.GroupBoxNamePlate.Controls.Add(Me.LabelAssetType)
        resources.ApplyResources(Me.GroupBoxNamePlate, "GroupBoxNamePlate")
        Me.GroupBoxNamePlate.Name = "GroupBoxNamePlate"
        Me.GroupBoxNamePlate.TabStop = False
        '
        'pnlCriticality
        '
        Me.pnlCriticality.Controls.Add(Me.cbCritGreater)
        Me.pnlCriticality.Controls.Add(Me.cbCritEqual)
        Me.pnlCriticality.Controls.Add(Me.cbCritLess)
        Me.pnlCriticality.Controls.Add(Me.txtCriticality)
        Me.pnlCriticality.Controls.Add(Me.lblCriticality)
        resources.ApplyResources(Me.pnlCriticality, "pnlCriticality")
        Me.pnlCriticality.Name = "pnlCriticality"
        '
        'cbCritGreater
        '
        resources.ApplyResources(Me.cbCritGreater, "cbCritGreater")
        Me.cbCritGreater.Name = "cbCritGreater"
        Me.cbCritGreater.UseVisualStyleBackColor = True
        '
        'cbCritEqual
        '
        resources.ApplyResources(Me.cbCritEqual, "cbCritEqual")
        Me.cbCritEqual.Name = "cbCritEqual"
        Me.cbCritEqual.UseVisualStyleBackColor = True
        '
        'cbCritLess
        '
        resources.ApplyResources(Me.cbCritLess, "cbCritLess")
        Me.cbCritLess.Name = "cbCritLess"
        Me.cbCritLess.UseVisualStyleBackColor = True
        '
        'txtCriticality
        '
        Me.txtCriticality.BackColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Me.txtCriticality, "txtCriticality")
        Me.txtCriticality.Name = "txtCriticality"
        '
        'lblCriticality
        '
        resources.ApplyResources(Me.lblCriticality, "lblCriticality")
        Me.lblCriticality.Name = "lblCriticality"
        '
        'lblLessGreater3
        '
        resources.ApplyResources(Me.lblLessGreater3, "lblLessGreater3")
        Me.lblLessGreater3.Name = "lblLessGreater3"
        '
        'pnl_NP_NC
        '
        resources.ApplyResources(Me.pnl_NP_NC, "pnl_NP_NC")
        Me.pnl_NP_NC.Name = "pnl_NP_NC"
        '
        'txtModelNumber
        '
        resources.ApplyResources(Me.txtModelNumber, "txtModelNumber")
        Me.txtModelNumber.Name = "txtModelNumber"
        '
        'txtFrame
        '
        resources.ApplyResources(Me.txtFrame, "txtFrame")
        Me.txtFrame.Name = "txtFrame"
        '
        'txtSerialNumber
        '
        resources.ApplyResources(Me.txtSerialNumber, "txtSerialNumber")
        Me.txtSerialNumber.Name = "txtSerialNumber"
        '
        'LabelGreaterThan
        '
        resources.ApplyResources(Me.LabelGreaterThan, "LabelGreaterThan")
        Me.LabelGreaterThan.Name = "LabelGreaterThan"
        '
        'ComboBoxManufacturer
        '
        Me.ComboBoxManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxManufacturer, "ComboBoxManufacturer")
        Me.ComboBoxManufacturer.Name = "ComboBoxManufacturer"
        '
        'ComboBoxAssetType
        '
        Me.ComboBoxAssetType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxAssetType, "ComboBoxAssetType")
        Me.ComboBoxAssetType.Name = "ComboBoxAssetType"
        '
        'LabelFrame
        '
        resources.ApplyResources(Me.LabelFrame, "LabelFrame")
        Me.LabelFrame.Name = "LabelFrame"
        '
        'LabelSerialNumber
        '
        resources.ApplyResources(Me.LabelSerialNumber, "LabelSerialNumber")
        Me.LabelSerialNumber.Name = "LabelSerialNumber"
        '
        'LabelModelNumber
        '
        resources.ApplyResources(Me.LabelModelNumber, "LabelModelNumber")
        Me.LabelModelNumber.Name = "LabelModelNumber"
        '
        'LabelManufacturer
        '
        resources.ApplyResources(Me.LabelManufacturer, "LabelManufacturer")
        Me.LabelManufacturer.Name = "LabelManufacturer"
        '
        'LabelAssetType
        '
        resources.ApplyResources(Me.LabelAssetType, "LabelAssetType")
        Me.LabelAssetType.Name = "LabelAssetType"
        '
        'lblAssetSection
        '
        resources.ApplyResources(Me.lblAssetSection, "lblAssetSection")
        Me.lblAssetSection.Name = "lblAssetSection"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'cboAssetSection
        '
        Me.cboAssetSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboAssetSection, "cboAssetSection")
        Me.cboAssetSection.Name = "cboAssetSection"
        '
        'ComboBoxTestType
        '
        Me.ComboBoxTestType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ComboBoxTestType, "ComboBoxTestType")
        Me.ComboBoxTestType.Name = "ComboBoxTestType"
        '
        'gbTest
        '
        Me.gbTest.Controls.Add(Me.pnlMainTestData)
        Me.gbTest.Controls.Add(Me.lblLessGreater2)
        resources.ApplyResources(Me.gbTest, "gbTest")
        Me.gbTest.Name = "gbTest"
        Me.gbTest.TabStop = False
        '
        'pnlMainTestData
        '
        Me.pnlMainTestData.Controls.Add(Me.pnlNumData2)
        Me.pnlMainTestData.Controls.Add(Me.gbTestData)
        resources.ApplyResources(Me.pnlMainTestData, "pnlMainTestData")
        Me.pnlMainTestData.Name = "pnlMainTestData"
        '
        'pnlNumData2
        '
        resources.ApplyResources(Me.pnlNumData2, "pnlNumData2")
        Me.pnlNumData2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlNumData2.Name = "pnlNumData2"
        '
        'gbTestData
        '
        Me.gbTestData.Controls.Add(Me.pnlNumData1)
        resources.ApplyResources(Me.gbTestData, "gbTestData")
        Me.gbTestData.Name = "gbTestData"
        Me.gbTestData.TabStop = False
        '
        'pnlNumData1
        '
        resources.ApplyResources(Me.pnlNumData1, "pnlNumData1")
        Me.pnlNumData1.Name = "pnlNumData1"
        '
        'lblLessGreater2
        '
        Me.lblLessGreater2.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.lblLessGreater2, "lblLessGreater2")
        Me.lblLessGreater2.Name = "lblLessGreater2"
        '
        'btnSearch
        '
        resources.ApplyResources(Me.btnSearch, "btnSearch")
        Me.btnSearch.Name = "btnSearch"
        '
        'cbNotAssigned
        '
        resources.ApplyResources(Me.cbNotAssigned, "cbNotAssigned")
        Me.cbNotAssigned.Name = "cbNotAssigned"
        '
        'cbGood
        '
        resources.ApplyResources(Me.cbGood, "cbGood")
        Me.cbGood.Name = "cbGood"
        '
        'cbObserve
        '
        resources.ApplyResources(Me.cbObserve, "cbObserve")
        Me.cbObserve.Name = "cbObserve"
        '
        'cbCaution
        '
        resources.ApplyResources(Me.cbCaution, "cbCaution")
        Me.cbCaution.Name = "cbCaution"
        '
        'cbSevere
        '
        resources.ApplyResources(Me.cbSevere, "cbSevere")
        Me.cbSevere.Name = "cbSevere"
        '
        'rbMatchAllTestData
        '
        resources.ApplyResources(Me.rbMatchAllTestData, "rbMatchAllTestData")
        Me.rbMatchAllTestData.Name = "rbMatchAllTestData"
        '
        'rbMatchAnyTestData
        '
        resources.ApplyResources(Me.rbMatchAnyTestData, "rbMatchAnyTestData")
        Me.rbMatchAnyTestData.Checked = True
        Me.rbMatchAnyTestData.Name = "rbMatchAnyTestData"
        Me.rbMatchAnyTestData.TabStop = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.useDateCB)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.dtpTestDate)
        Me.GroupBox2.Controls.Add(Me.RadioButtonNotTested)
        Me.GroupBox2.Controls.Add(Me.RadioButtonTested)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'useDateCB
        '
        resources.ApplyResources(Me.useDateCB, "useDateCB")
        Me.useDateCB.Name = "useDateCB"
        Me.useDateCB.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'dtpTestDate
        '
        resources.ApplyResources(Me.dtpTestDate, "dtpTestDate")
        Me.dtpTestDate.Name = "dtpTestDate"
        '
        'RadioButtonNotTested
        '
        resources.ApplyResources(Me.RadioButtonNotTested, "RadioButtonNotTested")
        Me.RadioButtonNotTested.Name = "RadioButtonNotTested"
        '
        'RadioButtonTested
        '
        resources.ApplyResources(Me.RadioButtonTested, "RadioButtonTested")
        Me.RadioButtonTested.Name = "RadioButtonTested"
        '
        'btnBack
        '
        resources.ApplyResources(Me.btnBack, "btnBack")
        Me.btnBack.Name = "btnBack"
        '
        'ButtonClearCriteria
        '
        resources.ApplyResources(Me.ButtonClearCriteria, "ButtonClearCriteria")
        Me.ButtonClearCriteria.Name = "ButtonClearCriteria"
        Me.ButtonClearCriteria.UseVisualStyleBackColor = True
        '
        'lblsite
        '
        resources.ApplyResources(Me.lblsite, "lblsite")
        Me.lblsite.Name = "lblsite"
        '
        'resultsCounterLabel
        '
        resources.ApplyResources(Me.resultsCounterLabel, "resultsCounterLabel")
        Me.resultsCounterLabel.Name = "resultsCounterLabel"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbNotAssigned)
        Me.GroupBox1.Controls.Add(Me.cbGood)
        Me.GroupBox1.Controls.Add(Me.cbObserve)
        Me.GroupBox1.Controls.Add(Me.cbCaution)
        Me.GroupBox1.Controls.Add(Me.cbSevere)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbMatchAnyTestData)
        Me.GroupBox3.Controls.Add(Me.rbMatchAllTestData)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'searchSiteOnlyCB
        '
        resources.ApplyResources(Me.searchSiteOnlyCB, "searchSiteOnlyCB")
        Me.searchSiteOnlyCB.Name = "searchSiteOnlyCB"
        '
        'gbDriveOnAsset
        '
        Me.gbDriveOnAsset.Controls.Add(Me.tbDriveVoltage)
        Me.gbDriveOnAsset.Controls.Add(Me.Label6)
        Me.gbDriveOnAsset.Controls.Add(Me.tbDriveSerial)
        Me.gbDriveOnAsset.Controls.Add(Me.tbDriveAssetID)
        Me.gbDriveOnAsset.Controls.Add(Me.tbDriveManufacturer)
        Me.gbDriveOnAsset.Controls.Add(Me.Label1)
        Me.gbDriveOnAsset.Controls.Add(Me.Label4)
        Me.gbDriveOnAsset.Controls.Add(Me.Label5)
        Me.gbDriveOnAsset.Controls.Add(Me.hasDriveDB)
        resources.ApplyResources(Me.gbDriveOnAsset, "gbDriveOnAsset")
        Me.gbDriveOnAsset.Name = "gbDriveOnAsset"
        Me.gbDriveOnAsset.TabStop = False
        '
        'tbDriveVoltage
        '
        resources.ApplyResources(Me.tbDriveVoltage, "tbDriveVoltage")
        Me.tbDriveVoltage.Name = "tbDriveVoltage"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'tbDriveSerial
        '
        resources.ApplyResources(Me.tbDriveSerial, "tbDriveSerial")
        Me.tbDriveSerial.Name = "tbDriveSerial"
        '
        'tbDriveAssetID
        '
        resources.ApplyResources(Me.tbDriveAssetID, "tbDriveAssetID")
        Me.tbDriveAssetID.Name = "tbDriveAssetID"
        '
        'tbDriveManufacturer
        '
        resources.ApplyResources(Me.tbDriveManufacturer, "tbDriveManufacturer")
        Me.tbDriveManufacturer.Name = "tbDriveManufacturer"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'hasDriveDB
        '
        resources.ApplyResources(Me.hasDriveDB, "hasDriveDB")
        Me.hasDriveDB.Name = "hasDriveDB"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblAssetSection)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.gbTest)
        Me.GroupBox4.Controls.Add(Me.cboAssetSection)
        Me.GroupBox4.Controls.Add(Me.GroupBox2)
        Me.GroupBox4.Controls.Add(Me.ComboBoxTestType)
        Me.GroupBox4.Controls.Add(Me.GroupBox3)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'FormAdvancedSearch
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gbDriveOnAsset)
        Me.Controls.Add(Me.searchSiteOnlyCB)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonClearCriteria)
        Me.Controls.Add(Me.lblsite)
        Me.Controls.Add(Me.resultsCounterLabel)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.GroupBoxNamePlate)
        Me.Controls.Add(Me.btnSearch)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormAdvancedSearch"
        Me.GroupBoxNamePlate.ResumeLayout(False)
        Me.GroupBoxNamePlate.PerformLayout()
        Me.pnlCriticality.ResumeLayout(False)
        Me.pnlCriticality.PerformLayout()
        Me.gbTest.ResumeLayout(False)
        Me.pnlMainTestData.ResumeLayout(False)
        Me.gbTestData.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.gbDriveOnAsset.ResumeLayout(False)
        Me.gbDriveOnAsset.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelManufacturer As System.Windows.Forms.Label
    Friend WithEvents LabelModelNumber As System.Windows.Forms.Label
    Friend WithEvents LabelSerialNumber As System.Windows.Forms.Label
    Friend WithEvents LabelFrame As System.Windows.Forms.Label
    Friend WithEvents ComboBoxManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents LabelGreaterThan As System.Windows.Forms.Label
    Friend WithEvents lblLessGreater2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonNotTested As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonTested As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBoxAssetType As System.Windows.Forms.ComboBox
    Friend WithEvents LabelAssetType As System.Windows.Forms.Label
    Friend WithEvents GroupBoxNamePlate As System.Windows.Forms.GroupBox
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents pnl_NP_NC As System.Windows.Forms.Panel
    Friend WithEvents pnlNumData1 As System.Windows.Forms.Panel
    Friend WithEvents cbNotAssigned As System.Windows.Forms.CheckBox
    Friend WithEvents cbGood As System.Windows.Forms.CheckBox
    Friend WithEvents cbObserve As System.Windows.Forms.CheckBox
    Friend WithEvents cbCaution As System.Windows.Forms.CheckBox
    Friend WithEvents cbSevere As System.Windows.Forms.CheckBox
    Friend WithEvents gbTestData As System.Windows.Forms.GroupBox
    Friend WithEvents pnlMainTestData As System.Windows.Forms.Panel
    Friend WithEvents pnlNumData2 As System.Windows.Forms.Panel
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtModelNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtFrame As System.Windows.Forms.TextBox
    Friend WithEvents gbTest As System.Windows.Forms.GroupBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblsite As System.Windows.Forms.Label
    Friend WithEvents rbMatchAllTestData As System.Windows.Forms.RadioButton
    Friend WithEvents rbMatchAnyTestData As System.Windows.Forms.RadioButton
    Friend WithEvents lblLessGreater3 As System.Windows.Forms.Label
    Friend WithEvents pnlCriticality As System.Windows.Forms.Panel
    Friend WithEvents txtCriticality As System.Windows.Forms.TextBox
    Friend WithEvents lblCriticality As System.Windows.Forms.Label
    Friend WithEvents cbCritGreater As System.Windows.Forms.CheckBox
    Friend WithEvents cbCritEqual As System.Windows.Forms.CheckBox
    Friend WithEvents cbCritLess As System.Windows.Forms.CheckBox
    Friend WithEvents resultsCounterLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonClearCriteria As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAssetSection As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboAssetSection As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxTestType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtpTestDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents useDateCB As System.Windows.Forms.CheckBox
    Friend WithEvents searchSiteOnlyCB As System.Windows.Forms.CheckBox
    Friend WithEvents gbDriveOnAsset As System.Windows.Forms.GroupBox
    Friend WithEvents hasDriveDB As System.Windows.Forms.CheckBox
    Friend WithEvents tbDriveVoltage As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents tbDriveSerial As TextBox
    Friend WithEvents tbDriveAssetID As TextBox
    Friend WithEvents tbDriveManufacturer As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents GroupBox4 As GroupBox
End Class
End Namespace
