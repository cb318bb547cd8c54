' A Windows Forms dialog that collects company, site and time-zone details and seeds a new or
' converted database with its first site records. The caller must run formInitalize before showing
' the form: it stores the connection, token and flags, works out the UI folder, and adjusts the
' layout to the conversion type held in module-level globals. The browse buttons then enable the
' location and site panels in order, and the key and focus handlers enable the Start button.
' Command1_Click validates the input and may attach fresh database files. It then writes site
' globals, updates conv.xml and runs a fixed series of inserts, collecting progress text that
' writeToLog appends to the log file.
Option Strict Off
Option Explicit On
Imports belmemex.util
Imports System.IO

Public Class frmSite
   Inherits System.Windows.Forms.Form

#Region "ListItem class"
   ''' <summary>
   ''' Pairs a key with display text for the diagnostic combo, which shows Text through
   ''' DisplayMember. The start handler reads the selection by index, not by Key.
   ''' </summary>
   Private Class ListItem
      private m_Key As String
      private m_Text As String

      Public Sub New(ByVal Key As String, ByVal Text As String)
         m_Key = Key
         m_Text = Text
      End Sub

      Public ReadOnly Property Text() As String
         Get
            Return m_Text
         End Get
      End Property

      Public ReadOnly Property Key() As String
         Get
            Return m_Key
         End Get
      End Property

   End Class
#End Region

#Region "Local Variables"
   ''' <summary>
   ''' Set by formInitalize. Every insert in the start handler runs on this connection, and cmdExit
   ''' closes it only when it is open.
   ''' </summary>
   Private _SQLConnection As SqlClient.SqlConnection
   ''' <summary>
   ''' The start handler overwrites its Database property. userLogin, ServerName and UserPassword
   ''' read straight from it, so they need formInitalize to have run first.
   ''' </summary>
   Private _connectToken As belmemex.util.ConnectionToken
   ''' <summary>
   ''' A file number for a log the caller has already opened. PrintLine in the error path and
   ''' InsertAdminUser both write to it.
   ''' </summary>
   Private _iFileNum As Integer
   Private _fillRefTbl As Boolean
   Private _standAlone As Boolean = False
   ''' <summary>
   ''' When True, the user must choose a location for a new data file before the site panel is
   ''' enabled, and Start copies and attaches the initial database files there.
   ''' </summary>
   Private _getNewLocation As Boolean
   Private _ttConvertLoc As New ToolTip
   Private _ttNewLoc As New ToolTip
   ''' <summary>
   ''' Set only by btnLocationNew after a successful choice. It is then passed to
   ''' CopyAndAttachInitialDatabaseFiles.
   ''' </summary>
   Private _dbPathName As String
   ''' <summary>
   ''' Worked out in formInitalize. GetFileLocation resolves file names against it.
   ''' </summary>
   private _UIPath as String

#End Region
#Region "Read-only Properties"

   Public ReadOnly Property sql_connection() As SqlClient.SqlConnection
      Get
         Return _SQLConnection
      End Get
   End Property

   Public ReadOnly Property connectToken() As belmemex.util.ConnectionToken
      Get
         connectToken = _connectToken
      End Get
   End Property

   Public ReadOnly Property ifilenum() As Integer
      Get
         ifilenum = _iFileNum
      End Get
   End Property
   Public ReadOnly Property FillRefTbl() As Boolean
      Get
         FillRefTbl = _fillRefTbl
      End Get
   End Property
   Public ReadOnly Property StandAlone() As Boolean
      Get
         StandAlone = _standAlone
      End Get
   End Property
   Public ReadOnly Property GetNewLocation() As Boolean
      Get
         GetNewLocation = _getNewLocation
      End Get
   End Property
   Public ReadOnly Property userLogin() As String
      Get
         userLogin = _connectToken.Login
      End Get

   End Property
   Public ReadOnly Property ServerName() As String
      Get
         ServerName = _connectToken.Server
      End Get

   End Property

   Public ReadOnly Property UserPassword() As String
      Get
         UserPassword = _connectToken.Password
      End Get
   End Property


#End Region

   ''' <summary>
   ''' Closes the connection and ignores any error from doing so. End then stops the whole
   ''' application, not just this form.
   ''' </summary>
   Private Sub cmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdExit.Click
      Try
         If Not _SQLConnection Is Nothing Then
            If _SQLConnection.State = ConnectionState.Open Then _SQLConnection.Close()
            _SQLConnection = Nothing
         End If
      Catch e As Exception
      End Try
      End
   End Sub

   ''' <summary>
   ''' Returns the full path when the file exists under _UIPath and an empty string otherwise, so
   ''' callers must test for "". For example, "a.xml" with _UIPath "D:\Prog\UI" gives
   ''' "D:\Prog\UI\a.xml" if that file is present.
   ''' </summary>
   Public Function GetFileLocation(ByVal fileName As String, Optional ByVal componentName As String = "ui") As String
      Dim path As String = IO.Path.Combine(_UIPath, fileName)
      If IO.File.Exists(path) Then
         Return path
      End If

      Return ""
   End Function

   ''' <summary>
   ''' Must run before the form is shown. It copies all arguments into fields, though sql_connection
   ''' is ByRef it is only read, then builds the layout for the current conversion type.
   ''' </summary>
   Public Sub formInitalize(ByRef sql_connection As SqlClient.SqlConnection, ByVal connectToken As belmemex.util.ConnectionToken, ByVal errorLogNumber As Integer, ByVal fillRefTbl As Boolean, ByVal isStandAlone As Boolean, ByVal getNewLocation As Boolean)
      Dim session As belmemex.util.SessionObject

      _SQLConnection = sql_connection
      _connectToken = connectToken
      _iFileNum = errorLogNumber
      _fillRefTbl = fillRefTbl
      _standAlone = isStandAlone
      _getNewLocation = getNewLocation

      ' Selects the second frequency entry. The start handler parses cboNP_Freq.Text with CInt
      ' even when the combo is hidden, so a numeric item must be selected here.
      cboNP_Freq.SelectedIndex = 1
      txtSiteName.Focus()

      ' Examples: StartupPath "D:\Src\App\Convert\bin" ends in bin, giving "D:\Src\App\Convert",
      ' then "D:\Src\App", then "D:\Src", then "D:\Src\UI\bin". "D:\Prog\Convert" gives
      ' "D:\Prog\UI". The bin test ignores case.
      _UIPath = Directory.GetParent(Application.StartupPath).ToString
      If Application.StartupPath.toLower.EndsWith("bin") Then
         _UIPath = Directory.GetParent(_UIPath).ToString
         _UIPath = Directory.GetParent(_UIPath).ToString
         _UIPath = IO.Path.Combine(_UIPath, "UI" & Path.DirectorySeparatorChar & "bin")
      Else
         _UIPath = IO.Path.Combine(_UIPath, "UI")
      End If


      session = New belmemex.util.SessionObject
      belmemex.util.BelmemexTimeZoneInformation.Init(session)

      ' Prefilled from globals set elsewhere. The site code box shows the decimal site id, while
      ' the stored site code is the hex value built in the start handler.
      txtCompanyName.Text = mGlobal_sCompanyName
      txtEnterpriseID.Text = CStr(mGlobal_EnterpriseID)
      txtSiteCode.Text = CStr(mGlobal_SiteID)

      ' The GMT offset and frequency controls stay visible for only one conversion type and are
      ' hidden for every other.
      If mGlobal_ConvType <> ConvType.WinvisConvertdb Then
         Label27.Visible = False 'Winvis Database GMT offset
         txtGMTOffset.Visible = False
         Label29.Visible = False 'minutes Label
         Label28.Visible = False 'NP_Freq
         cboNP_Freq.Visible = False
         Label30.Visible = False ' Hz
      End If
      
      Select Case mGlobal_ConvType
         Case ConvType.Localdb

         ' A new database needs no source file, so the conversion panel is hidden and the form
         ' shrinks by its height. Step numbering depends on whether a new location must be picked.
         Case ConvType.Newdb
            PanelDBConvert.Visible = False
            Me.Height = Me.Height - PanelDBConvert.Height

            If _getNewLocation Then
               lblStepLocation.Text = MultiLang.Translate("Step 1:")
               lblStepSite.Text = MultiLang.Translate("Step 2:")
               PanelLocation.Enabled = True
            Else
               lblStepSite.Text = MultiLang.Translate("Step 1:")
               PanelLocation.Visible = False
               Me.Height = Me.Height - PanelLocation.Height

            End If
            Me.Text = MultiLang.Translate("Create New Database")
         Case ConvType.ReconConvertdb

         Case ConvType.WinvisConvertdb
            ' Choosing the source database stays step 1 here, so the site step keeps "Step 2" even
            ' when the location panel is removed.
            If _getNewLocation = False Then
               lblStepSite.Text = MultiLang.Translate("Step 2:")
               PanelLocation.Visible = False
               Me.Height = Me.Height - PanelLocation.Height
            End If
            Me.Text = MultiLang.Translate("WinVis Database Conversion")
      End Select
      ' The diagnostic combo is filled only when the form is not stand-alone, which is the only
      ' case in which the start handler reads it.
      fillOutTimeZones()
      If Not _standAlone Then
         FillOutDiagnostic()
      End If

      CenterToScreen()
      Focus()
   End Sub

   ''' <summary>
   ''' Runs the whole setup: validation, optional attach, globals, conv.xml, the inserts, admin
   ''' user, and the optional progress dialog. Any exception drops into the Catch, and the Finally
   ''' always logs the accumulated text.
   ''' </summary>
   Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStart.Click
      Dim startSQLStmt As String = ""
      Dim now_gmt As String = ""
      Dim sDBName As String
      Dim iRandomNum As Integer
      Dim ldb_status As Boolean
      Dim sStatusMsg As String
      Dim dbpdmaInit As String

      ldb_status = True
      sStatusMsg = ""
      dbpdmaInit = ""
      cmdStart.Enabled = False
      Cursor = Cursors.WaitCursor
      Try
         'GENERATE CONVERSION SQL STATEMENT TO SEND TO SQL SERVER AND HIGHLIGHT CONVERSION STATUS
         If mGlobal_IsMSDEServer Then
            ' The database name depends on the server kind and is written into the token before
            ' any attach or copy uses it.
            sDBName = "MCEGold_Data"
         Else
            sDBName = "MCEGold_Local"
         End If
         _connectToken.Database = sDBName

         ' Missing default database files close the form at once.
         If Not clsUtil.areDefaultDatabasesAvailable() Then
            sStatusMsg = MultiLang.TranslateFormat("The files required for this action are not available.{0}Please run a repair using the MCEGold CD to fix this problem and try again.", Environment.NewLine)
            MessageBox.Show(sStatusMsg, MultiLang.Translate("Missing Database Files"), MessageBoxButtons.OK)
            Close()
            Return
         End If

         ' Each failed required field re-enables Start and returns. The Finally still logs, but
         ' the Close at the end is skipped, so the form stays open for correction.
         If clsUtil.Trim(txtSiteCode.Text) = "" Then
            MessageBox.Show(MultiLang.Translate("Site Code Is Required."), MultiLang.Translate("Required Field Missing"), MessageBoxButtons.OK)
            cmdStart.Enabled = True
            Return
         End If
         If clsUtil.Trim(txtCompanyName.Text) = "" Then
            MessageBox.Show(MultiLang.Translate("Company Name Is Required."), MultiLang.Translate("Required Field Missing"), MessageBoxButtons.OK)
            cmdStart.Enabled = True
            Return
         End If
         If clsUtil.Trim(txtSiteName.Text) = "" Then
            MessageBox.Show(MultiLang.Translate("Site Name Is Required."), MultiLang.Translate("Required Field Missing"), MessageBoxButtons.OK)
            cmdStart.Enabled = True
            Return
         End If

         ' With no new location, ldb_status stays True. A False result goes to the Else branch,
         ' which shows sStatusMsg and leaves the form open.
         If _getNewLocation Then
            ldb_status = clsUtil.CopyAndAttachInitialDatabaseFiles(_connectToken, _SQLConnection, _dbPathName, dbpdmaInit, sStatusMsg)
         End If
         If ldb_status Then
            If _standAlone Then
               mGlobal_isAllSiteDiagnostic = False
            Else
               ' Index 0 ("New Site Only") gives False and 1 ("All Sites") gives True. Any other
               ' index, such as -1, leaves the global as it was.
               Select Case ComboDiagnostic.SelectedIndex
                  Case 0
                     mGlobal_isAllSiteDiagnostic = False
                  Case 1
                     mGlobal_isAllSiteDiagnostic = True
               End Select
            End If

            ' Joins the hex forms of the enterprise id and site id, each requested at width 8. The
            ' result is used as the db-site value in every insert below.
            mGlobal_iSiteCode = clsUtil.convertDecimalToHex(CStr(mGlobal_EnterpriseID), CStr(8)) + clsUtil.convertDecimalToHex(CStr(mGlobal_SiteID), CStr(8))
            ' CInt throws on non-numeric text, which the outer Catch reports.
            mGlobal_iNP_Freq = CInt(cboNP_Freq.Text)

            ' The combo is empty only when fillOutTimeZones failed. Otherwise the Tag of the
            ' selected ItemTag is read late-bound, which Option Strict Off permits.
            If cmbTimeZone.Items.Count < 1 Then
               'If the timezone combobox wasn't built
               ' default to current timezone
               mGlobal_TZ = BelmemexTimeZoneInformation.CurrentTimeZone
            Else
               mGlobal_TZ = DirectCast(cmbTimeZone.SelectedItem.tag, TimeZoneInfo)
            End If

            'This is a hack to load the conv info into the mGlobal variables
            Dim conv_info As DataSet
            conv_info = New DataSet
            ' conv.xml in the Req folder must hold the conv_info and last_conv tables, and
            ' last_conv must have at least one row, or Rows(0) throws.
            conv_info.ReadXml(Path.Combine(clsUtil.GetPath, "Req", "conv.xml"))
            ' Reference tables are loaded before any site rows are inserted.
            If _fillRefTbl Then load_ref_tables(_SQLConnection, Me)
            If mGlobal_ConvType = ConvType.WinvisConvertdb Then
               Dim conv_drow As DataRow
               ' Appends a history row to conv_info and overwrites the single last_conv row with
               ' the same three values, then saves the file.
               conv_drow = conv_info.Tables("conv_info").NewRow
               conv_drow.Item("Sitecode") = mGlobal_iSiteCode
               conv_drow.Item("Source_Database") = mGlobal_sOrigDB
               conv_drow.Item("Company_Name") = txtCompanyName.Text
               conv_info.Tables("conv_info").Rows.Add(conv_drow)
               conv_info.Tables("last_conv").Rows(0).Item("Sitecode") = mGlobal_iSiteCode
               conv_info.Tables("last_conv").Rows(0).Item("Source_Database") = mGlobal_sOrigDB
               conv_info.Tables("last_conv").Rows(0).Item("Company_Name") = txtCompanyName.Text
               conv_info.WriteXml(Path.Combine(clsUtil.GetPath, "Req", "conv.xml"))
               conv_info.Clear()
               conv_info = Nothing
            End If
            'This is the end of the hack************************************************

            iRandomNum = CInt(clsconvert.Random_number(2000000000))
            ' Rnd lies in [0,1), so the result is 1 to 1,000,000,000. For example, Rnd = 0.25
            ' gives 250,000,001. The value is stored as lc_virtual_sg in the site row.
            iRandomNum = CInt(Int((1000000000 * Rnd) + 1))

            now_gmt = clsUtil.GetNowGMT()

            'BEGIN PATCH # IL-001 - CR# 1064002165:  ALLOW FOR USE OF APOSTROPHES IN ALL SITE TABLE FIELDS
            If InStr(1, txtSiteCode.Text, "'") > 0 Then txtSiteCode.Text = Replace(txtSiteCode.Text, "'", "''")
            If InStr(1, txtCompanyName.Text, "'") > 0 Then txtCompanyName.Text = Replace(txtCompanyName.Text, "'", "''")
            If InStr(1, txtSiteName.Text, "'") > 0 Then txtSiteName.Text = Replace(txtSiteName.Text, "'", "''")
            'END OF PATCH # IL-001

            mGlobal_sSiteName = clsUtil.Trim(txtSiteName.Text)
            ' One GUID links the segment row to its segment_on_site row. The site row gets a
            ' separate new GUID.
            Dim segmentUUID As String = Guid.NewGuid.ToString()
            ' dbpdmaInit collects a progress line before each statement and is handed to every
            ' ExecuteNonQuery. The Finally writes it to the log file.
            dbpdmaInit &= "inserting enterprise..." & Environment.NewLine
            ' The company name fills both user_tag_ident and name, and the new site code is
            ' recorded as the last-updating site.
            startSQLStmt = "Insert into enterprise(enterprise_id, ent_db_site, ent_db_id, ent_type_code, user_tag_ident, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) " & "values ( '" & CStr(mGlobal_EnterpriseID) & "', '0000000000000000', '2', '3', '" & txtCompanyName.Text & "', '" & txtCompanyName.Text & "', '" & now_gmt & "', '" & mGlobal_iSiteCode & "', '1', '1') "
            clsUtil.ExecuteNonQuery(_SQLConnection, startSQLStmt, dbpdmaInit)

            dbpdmaInit &= "inserting site..." & Environment.NewLine
            ' The site row uses the hex site code as its key and keeps the decimal enterprise and
            ' site ids as separate columns.
            startSQLStmt = "Insert into site(site_code, enterprise_id, site_id, user_tag_ident, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_virtual_sg, st_db_site, st_db_id, st_type_code, name,UUID) " & "values ('" & mGlobal_iSiteCode & "', '" & CStr(mGlobal_EnterpriseID) & "', '" & CStr(mGlobal_SiteID) & "', '" & mGlobal_sSiteName & "','" & now_gmt & "', '" & mGlobal_iSiteCode & "', '" & CStr(mGlobal_iDbId) & "', '1', '" & CStr(iRandomNum) & "', '0000000000000000', '2', '2', 'Customer Database','" & Guid.NewGuid.ToString & "')"
            clsUtil.ExecuteNonQuery(_SQLConnection, startSQLStmt, dbpdmaInit)

            dbpdmaInit &= "inserting site_database 1..." & Environment.NewLine
            ' The two site_database rows differ only in db_id, 0 and 1.
            startSQLStmt = "Insert into site_database(db_site, db_id, user_tag_ident, gmt_last_updated, last_upd_db_site, last_upd_db_id, name, rstat_type_code) " & "values ('" & mGlobal_iSiteCode & "', '0', '" & mGlobal_sSiteName & "', '" & now_gmt & "', '" & mGlobal_iSiteCode & "', '1', 'Customer Database', 1)"
            clsUtil.ExecuteNonQuery(_SQLConnection, startSQLStmt, dbpdmaInit)

            dbpdmaInit &= "inserting site_database 2..." & Environment.NewLine
            startSQLStmt = "Insert into site_database(db_site, db_id, user_tag_ident, gmt_last_updated, last_upd_db_site, last_upd_db_id, name, rstat_type_code) " & "values ('" & mGlobal_iSiteCode & "', '1', '" & mGlobal_sSiteName & "', '" & now_gmt & "', '" & mGlobal_iSiteCode & "', '1', 'Customer Database', 1)"
            clsUtil.ExecuteNonQuery(_SQLConnection, startSQLStmt, dbpdmaInit)

            dbpdmaInit &= "inserting segment..." & Environment.NewLine
            ' Creates virtual segment 0, and the next insert attaches it to the new site through
            ' segmentUUID.
            startSQLStmt = "Insert into segment(segment_site, segment_id, sg_db_site, sg_db_id, sg_type_code, segment_group_yn, user_tag_ident, name, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, segment_uuid, is_virtual) " & "values ('" & mGlobal_iSiteCode & "', '0', '000003F0066FD34F', 0, 1,'N', 'Virtual Segment', 'Virtual Segment','" & now_gmt & "', '" & mGlobal_iSiteCode & "', " & CStr(mGlobal_iDbId) & ", 1,'" & segmentUUID & "','1')"
            clsUtil.ExecuteNonQuery(_SQLConnection, startSQLStmt, dbpdmaInit)

            dbpdmaInit &= "inserting segment_on_site..." & Environment.NewLine
            startSQLStmt = "Insert into segment_on_site(site_code, segment_uuid, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code) " & "values ('" & mGlobal_iSiteCode & "','" & segmentUUID & "', '" & now_gmt & "', '" & mGlobal_iSiteCode & "', " & CStr(mGlobal_iDbId) & ", 1)"
            clsUtil.ExecuteNonQuery(_SQLConnection, startSQLStmt, dbpdmaInit)

            ' Hides the form and pumps pending messages so it does not stay painted behind the
            ' admin-user step or the progress dialog.
            Visible = False
            Refresh()
            Cursor = Cursors.Default

            Application.DoEvents()
            clsconvert.InsertAdminUser(_SQLConnection, mGlobal_iSiteCode, CStr(mGlobal_iDbId), CShort(_iFileNum), dbpdmaInit)
            If mGlobal_ConvType = ConvType.WinvisConvertdb Then
               Dim formprogress As New frmProgress
               ' The progress dialog is modal, so the handler resumes only after it closes, and
               ' then disposes it.
               formprogress.formInitialize(_SQLConnection, mGlobal_NewConversion, True)
               formprogress.ShowDialog()
               formprogress.Dispose()

            End If
            dbpdmaInit &= "Start DB Routine Completed..." & Environment.NewLine
            Cursor = Cursors.Default
         Else
            MessageBox.Show(sStatusMsg, MultiLang.Translate("Conversion Error"), MessageBoxButtons.OK)
            cmdStart.Enabled = True
            Return
         End If

      Catch exSql As Exception
         ' Error details go to the message box, to the accumulated log text, and through PrintLine
         ' to the caller's log file. After this the form closes.
         dbpdmaInit &= "ERROR in Start ..." & exSql.Message & Environment.NewLine
         MessageBox.Show(exSql.Message, MultiLang.Translate("Conversion Error"), MessageBoxButtons.OK)
         PrintLine(_iFileNum, CStr(Now) & vbCrLf & MultiLang.Translate("Error Occurred In Function cmdSave.click in frmSite: ") & Err.Description & vbCrLf & MultiLang.Translate("Number: ") & CStr(Err.Number) & vbCrLf & MultiLang.Translate("Source: ") & Err.Source & vbCrLf)
      Finally
         Cursor = Cursors.Default
         writeToLog(dbpdmaInit)
      End Try
      ' Reached after success and after a caught error, but not after the early Returns inside the
      ' Try.
      Close()
   End Sub

   ''' <summary>
   ''' Opens mGlobal_logFilePath in append mode and writes the text as is. Failures are shown to the
   ''' user and not rethrown.
   ''' </summary>
   Private Sub writeToLog(ByVal log_entry As String)
      Try
         Dim fs As StreamWriter = New StreamWriter(mGlobal_logFilePath, True)
         fs.Write(log_entry)
         fs.Close()
      Catch ex As Exception
         MessageBox.Show("Failed to create log - " + ex.Message)
         'Ignore this exception, the logging should not be stopping the main conivity flow.
      End Try
   End Sub

   ''' <summary>
   ''' The automatic and manual options switch whether the site code box can be edited.
   ''' </summary>
   Private Sub optAutoGen_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAutoGen.CheckedChanged
      If eventSender.Checked Then
         txtSiteCode.Enabled = False
      End If
   End Sub

   Private Sub optManualGen_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optManualGen.CheckedChanged
      If eventSender.Checked Then
         txtSiteCode.Enabled = True
      End If
   End Sub

   ''' <summary>
   ''' Stores the chosen source database in mGlobal_sOrigDB, which the start handler writes into
   ''' conv.xml. It then enables the next panel: the location panel if one is required, otherwise
   ''' the site panel.
   ''' </summary>
   Private Sub btnLocationOld_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLocationOld.Click
      Dim lcl_dbVal As String
      Dim lcl_status As Boolean
      Dim lcl_DefaultStart As String = "C:\"
      Dim lcl_DefaultFilename As String = "Database"
      Dim lcl_DefaultExtension As String = "mdb"
      lcl_dbVal = ""

      lcl_status = clsUtil.GetConversionDatabase(lcl_DefaultStart, lcl_DefaultFilename, lcl_DefaultExtension, lcl_dbVal, Me)
      If Not lcl_status Then Return

      _ttConvertLoc.RemoveAll()
      mGlobal_sOrigDB = lcl_dbVal
      txtConvertLoc.Text = lcl_dbVal
      _ttConvertLoc.SetToolTip(txtConvertLoc, lcl_dbVal)

      If _getNewLocation Then
         PanelLocation.Enabled = True
      Else
         PanelSiteInfo.Enabled = True
      End If

   End Sub

   ''' <summary>
   ''' The site panel is enabled only when a location was actually chosen. Cancelling leaves
   ''' _dbPathName and the panels unchanged.
   ''' </summary>
   Private Sub btnLocationNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLocationNew.Click
      Dim lcl_status As Boolean
      Dim newLoc As String = ""
      lcl_status = clsUtil.GetInitialDatabaseLocation("c:\", "belmemex_db", "mdf", newLoc)
      If lcl_status Then
         _ttNewLoc.RemoveAll()

         _dbPathName = newLoc
         txtNewLoc.Text = newLoc
         _ttNewLoc.SetToolTip(txtNewLoc, newLoc)
         PanelSiteInfo.Enabled = True

      Else
         'No Database was selected
         ' User backed out of the selection screen
      End If

   End Sub

#Region "TextBox Keyup and Lostfocus"

   Private Sub txtSiteName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSiteName.LostFocus
      ' The same rule appears in all four handlers: Start is enabled only when both names are
      ' non-blank after trimming and the site panel is enabled. The site code is checked later, in
      ' the start handler.
      If txtSiteName.Text.Trim.Length > 0 And txtCompanyName.Text.Trim.Length > 0 And PanelSiteInfo.Enabled Then cmdStart.Enabled = True Else cmdStart.Enabled = False
   End Sub
   Private Sub txtCompanyName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCompanyName.LostFocus
      If txtSiteName.Text.Trim.Length > 0 And txtCompanyName.Text.Trim.Length > 0 And PanelSiteInfo.Enabled Then cmdStart.Enabled = True Else cmdStart.Enabled = False
   End Sub

   Private Sub txtSiteName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSiteName.KeyUp
      If txtSiteName.Text.Trim.Length > 0 And txtCompanyName.Text.Trim.Length > 0 And PanelSiteInfo.Enabled Then cmdStart.Enabled = True Else cmdStart.Enabled = False
   End Sub
   Private Sub txtCompanyName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCompanyName.KeyUp
      If txtSiteName.Text.Trim.Length > 0 And txtCompanyName.Text.Trim.Length > 0 And PanelSiteInfo.Enabled Then cmdStart.Enabled = True Else cmdStart.Enabled = False
   End Sub

#End Region

#Region "Time Zone Selection Code"
   ''' <summary>
   ''' Wraps a TimeZoneInfo. ToString returns Text, so the combo shows the display name while the
   ''' start handler reads Tag.
   ''' </summary>
   Private Class ItemTag
      Public Tag As Object
      Public Text As String
      Public Overrides Function ToString() As String
         Return Text
      End Function
   End Class

   ''' <summary>
   ''' Lists every system time zone and preselects the one matching the local zone id. Any exception
   ''' is swallowed and can leave the combo empty, and the start handler covers that with its
   ''' fallback.
   ''' </summary>
   Private Sub fillOutTimeZones()
      Dim iIsDST As Integer = 0
      Dim iWinvisGMT As Integer = 0

      Try
         Me.cmbTimeZone.Items.Clear()
         Me.cmbTimeZone.DisplayMember = "Text"

         For Each info As TimeZoneInfo In TimeZoneInfo.GetSystemTimeZones
            Dim item As New ItemTag
            item.Text = info.DisplayName
            item.Tag = info
            Me.cmbTimeZone.Items.Add(item)
            If TimeZoneInfo.Local.Id = info.Id Then
               Me.cmbTimeZone.SelectedItem = item
            End If
         Next
      Catch ex As Exception
      End Try

   End Sub
#End Region

#Region "Add Items To ComboBox - Diagnostic"

   ''' <summary>
   ''' Adds the two scope choices and selects the first. The start handler maps them by position, so
   ''' their order matters.
   ''' </summary>
   Public Sub FillOutDiagnostic()
      Try
         ComboDiagnostic.DisplayMember = "Text"
         ComboDiagnostic.Items.Add(New ListItem(CStr(0), MultiLang.Translate("New Site Only")))
         ComboDiagnostic.Items.Add(New ListItem(CStr(0), MultiLang.Translate("All Sites")))
         ComboDiagnostic.SelectedIndex = 0
         ComboDiagnostic.Visible = True
         LblDiagnostic.Visible = True
      Catch ex As Exception

      End Try

   End Sub

#End Region
End Class
