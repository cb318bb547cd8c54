' Lists the external components the application still needs and installs the ones the user runs
' through this form. getInstallCount, or loadInstallList with reload, reads the encoded component
' file and merges model-dependent and model-independent rows into one table. getInstallCount also
' asks the updater's installations object, by reflection, whether each component is present.
' loadListToCLB shows the missing rows as unchecked items, and the install button walks the table
' in the same order, running each unticked item's command, re-checking it and ticking it when it
' reports installed. The steps share _installationListDT and poll MainForm.pause and
' MainForm.cancel, so MainForm must be set before formInitialize or an install.
Imports System.IO
Imports KeyCommon
Imports KeyCommon.DBCommon
Imports System.Data
Imports Microsoft.Win32
Imports System.Windows.Forms

Public Class FormInstallations
    Public MainForm As ObroTo
    Public UpdateClass As New updater.update
    ''' <summary>
    ''' Set True just before a component's command is dispatched and back to False after it, on
    ''' cancel and on each failure exit, so it is True only while one component is being run.
    ''' </summary>
    Public _currentlyInstalling As Boolean = False
    Public _installationDirectory As String
	Public _lockoutCompName As String
    Private Enum mcegoldAppMode
        standAlone = 1
        fieldTester = 2
        desktop = 4
        stationaryTester = 6
    End Enum

	private _installMode As Integer
	private _modelID As Integer
    ''' <summary>
    ''' Component table shared by getInstallCount, loadInstallList and installComponents; its rows
    ''' with is_installed equal to 0, in table order, define the checked-list items.
    ''' </summary>
    Private _installationListDT As DataTable
	Private _sqlDT As DataTable
    ''' <summary>
    ''' Encoded component list, decoded by updater.encoder and also passed by path to the updater's
    ''' table builders.
    ''' </summary>
    Private _componentXMLPath As String = Path.Combine(Application.StartupPath.ToString, "comp.rif")
    ''' <summary>
    ''' Per-component error text, looked up by component id after a command returns nonzero.
    ''' </summary>
    Private _componentErrorXMLPath As String = Path.Combine(Application.StartupPath.ToString, "comp_error.rif")

	Private _sys32Path As String = Environment.SystemDirectory
	''' <summary>
	''' Folder under the system directory that the install button moves to _renameSentinelPath for
	''' the duration of an install and moves back afterwards.
	''' </summary>
	Private _sentinelPath As String = IO.Path.Combine(_sys32Path, "Sentinel")
	private _renameSentinelPath As String = IO.Path.Combine(_sys32Path, "Sentinel_Temp")
    ''' <summary>
    ''' Compared against MainForm._dbcInfo.password; only while they match does the advanced
    ''' checkbox open the SQL advanced dialog.
    ''' </summary>
    Private _defaultPassword As String = "<default-sql-password>"
    ''' <summary>
    ''' Written to installationSqlVersion when the advanced checkbox is clear, replacing the version
    ''' parsed from the component name.
    ''' </summary>
    Private _defaultSQLLanguage As Integer = 0
    Private _updaterDllPath As String
    ''' <summary>
    ''' File whose check by isSpecialPSeriesVistaInstall decides whether getMCEGoldComponentsTable
    ''' passes its three-value array.
    ''' </summary>
    Private _isnFilePath as String = Path.Combine(Application.StartupPath, "setup.isn")

	Public Sub Back()

	End Sub
    ''' <summary>
    ''' Clears the MainForm reference, then closes and disposes the form, so nothing on it may be
    ''' used afterwards.
    ''' </summary>
    Public Sub CloseForm()
        MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

	''' <summary>
	''' Moves the Sentinel folder aside, ignoring a failed move, and runs installComponents with the
	''' advanced checkbox locked. The Finally block re-enables the checkbox and moves the folder
	''' back whenever the temporary name exists, even if installComponents threw; only a failed
	''' restore is reported.
	''' </summary>
	Private Sub installComponents(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles installButton.Click
		If Directory.Exists(_sentinelPath) Then
			Try
				System.IO.Directory.Move(_sentinelPath, _renameSentinelPath)
			Catch ex As Exception

			End Try

		End If
		advancedCB.Enabled = False
		Try
			Call installComponents()
		Finally
			advancedCB.Enabled = True
			If Directory.Exists(_renameSentinelPath) Then
				Try
					Directory.Move(_renameSentinelPath, _sentinelPath)
				Catch ex As Exception
					MessageBox.Show("The folder " & _renameSentinelPath & " could not be renamed back to " & _sentinelPath & ": " & ex.Message)
				End Try

			End If
		End Try

	End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Must run after MainForm is set, because the label text reads MainForm._appInfo. Without
    ''' reloadMissingComponentsList it shows the table already stored by getInstallCount; if none is
    ''' stored, loadListToCLB's exception is swallowed and the list stays empty. The list is
    ''' disabled, so only the install loop sets its ticks.
    ''' </summary>
    Public Sub formInitialize(ByVal appInfo As applicationInfo, keyInfo As MCEGoldKeyInfo, Optional ByVal reloadMissingComponentsList As Boolean = False)
        Me._installMode = appInfo.appmode
		Me._modelID = keyInfo.ModelId

        Me.installationsCLB.Enabled = False
        Me.advancedCB.Visible = False
		Me.installButton.Enabled = False
		Me.installButton.Enabled = True
        Me.infoLabel.Text = "The following components are required to be installed" & Environment.NewLine _
                        & "for the " & Me.MainForm._appInfo.appName & " to run properly." & Environment.NewLine & Environment.NewLine _
                        & "Click on the ""Install Components"" button to Install them."
        ' Lets the label repaint before the list is built.
        Application.DoEvents()

		Call Me.loadInstallList(reloadMissingComponentsList)
    End Sub
	''' <summary>
	''' Builds a fresh component table and returns how many components report not installed, using
	''' keyInfo.AppMode and ModelId rather than appInfo. Returns 0 without a message when comp.rif
	''' is absent. A thrown error is shown as error 001 and the count gathered so far is returned;
	''' the table is stored in _installationListDT only on success and when
	''' setResultingInstallTableToGLobal is True.
	''' </summary>
	Public Function getInstallCount(ByVal keyInfo As MCEGoldKeyInfo, ByVal appInfo As applicationInfo, Optional byref label As object = Nothing, optional setResultingInstallTableToGLobal as boolean = True) As Integer
		Dim tempInstallations As New updater.installations
		Dim tmpcount As Integer = 0
		If Not File.Exists(_componentXMLPath) Then Return tmpcount
		Dim tempDS As New DataSet
		Dim tempdt As New DataTable
		Me.initializeInstallTableList(tempdt)
		Try
			updater.encoder.getEncodedXMLFile(_componentXMLPath, tempDS)

			' The ByRef parameter is replaced with the updater's table, so the columns set up by
			' initializeInstallTableList are not what the later rows are appended to; that table
			' must carry the same column names.
			getMCEGoldComponentsTable(tempdt, tempDS, keyInfo.AppMode, keyInfo.ModelId)


			getNonModelDependentComps(tempdt, tempDS)

			invokeIsInstalledCall(tempdt, tempInstallations, tmpcount)

			If setResultingInstallTableToGLobal Then
				_installationListDT = New DataTable
				_installationListDT = tempdt
			End If

		Catch ex As Exception
			MessageBox.Show("Installation information error 001 : " & ex.Message)
		End Try

		Return tmpcount

	End Function

	Private Sub initializeInstallTableList(byref tableToInit as datatable)

		tableToInit = New DataTable("installationList")
		tableToInit.columns.add("id")
		tableToInit.Columns.Add("name")
		tableToInit.Columns.Add("file_name")
		tableToInit.Columns.Add("is_installed_call")
		tableToInit.Columns.Add("is_installed_call_parameters")
		tableToInit.Columns.Add("location")
		tableToInit.Columns.Add("command")
		tableToInit.Columns.Add("destination_folder")
		tableToInit.Columns.Add("is_installed")

	End Sub

	''' <summary>
	''' Appends each model-independent component from the updater as a new row of componentTable,
	''' copying the nine columns by name; componentTable must already have those columns.
	''' </summary>
	Private Sub getNonModelDependentComps(ByRef componentTable As DataTable, compDS As DataSet)
		Dim tempdt As New DataTable
		tempdt = Me.UpdateClass.getModelIndependentComponentsForInstallation(_componentXMLPath, Me.MainForm, Me.MainForm)
		For Each tempDR As DataRow In tempdt.Rows
			Dim newDR As DataRow = componentTable.NewRow
			newDR("id") = tempDR("id")
			newDR("name") = tempDR("name")
			newDR("file_name") = tempDR("file_name")
			newDR("is_installed_call") = tempDR("is_installed_call")
			newDR("is_installed_call_parameters") = tempDR("is_installed_call_parameters")
			newDR("location") = tempDR("location")
			newDR("command") = tempDR("command")
			newDR("destination_folder") = tempDR("destination_folder")
			newDR("is_installed") = tempDR("is_installed")

			componentTable.Rows.Add(newDR)
		Next
	End Sub
	''' <summary>
	''' Replaces componentTable with the updater's table for the given mode and model. When the .isn
	''' file marks a special install, a three-element array holding 1, 3 and 8, stored as strings,
	''' is passed along; otherwise Nothing is passed.
	''' </summary>
	Private Sub getMCEGoldComponentsTable(ByRef componentTable As DataTable, compDs As DataSet, appMode As Integer, modelId As Integer)
		Dim tempInstallations As New updater.installations
		Dim bpd As String()
		bpd = New String(2) {}
		If tempInstallations.isSpecialPSeriesVistaInstall(_isnFilePath) Then
			bpd(0) = 1
			bpd(1) = 3
			bpd(2) = 8
		Else
			bpd = Nothing
		End If
		componentTable = Me.UpdateClass.getComponentsForInstallation(_componentXMLPath, appMode, "", modelId, Me.MainForm, bpd, Me.MainForm._compsToBypass, MainForm)

	End Sub
    ''' <summary>
    ''' For each row, looks up the method named in is_installed_call on the runtime type of
    ''' installations and calls it, splitting is_installed_call_parameters on semicolons, so "a;b"
    ''' gives two string arguments. The result is used as a Boolean: False writes 0 to is_installed
    ''' and increments installCount, True writes 1. A row whose lookup or call throws is reported
    ''' and skipped, keeping its previous is_installed value.
    ''' </summary>
    Public Function invokeIsInstalledCall(componentInstallList As DataTable, ByRef installations As Object, ByRef installCount As Integer) As Integer
        For Each installComponent As DataRow In componentInstallList.Rows
            Try
                Application.DoEvents()
                Dim tempMI As System.Reflection.MethodInfo
                Dim prms() As System.Reflection.ParameterInfo
                tempMI = installations.GetType.GetMethod(installComponent("is_installed_call"))
                prms = tempMI.GetParameters
				Dim args As String() = installComponent("is_installed_call_parameters").ToString.Split(";")
				Dim returnObj As Object
				' An empty parameter string splits into one empty element, which means the method
				' is called with no arguments.
				If args.Length = 1 And args(0) = "" Then
					returnObj = tempMI.Invoke(installations, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType, Nothing, Nothing, Nothing)
				Else
					returnObj = tempMI.Invoke(installations, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType, Nothing, args, Nothing)
				End If

				Application.DoEvents()
                If Not returnObj Then
                    installComponent("is_installed") = 0
                        installCount += 1
                Else
                    installComponent("is_installed") = 1
                End If
                Application.DoEvents()
            Catch ex As Exception
                MessageBox.Show("Error looking up data on " & installComponent("name") & ": " & ex.Message)
            End Try
        Next
    End Function
	''' <summary>
	''' With reloadMissingComponentsList, rebuilds _installationListDT from comp.rif using the mode
	''' and model saved by formInitialize and ignores any error. No is-installed checks run here, so
	''' rows keep the is_installed values the updater returned.
	''' </summary>
	Public Sub loadInstallList(ByVal reloadMissingComponentsList As Boolean)
        If reloadMissingComponentsList Then
            Dim tempDS As New DataSet
            initializeInstallTableList(_installationListDT)
            Try
                updater.encoder.getEncodedXMLFile(_componentXMLPath, tempDS)

                getMCEGoldComponentsTable(_installationListDT, tempDS, _installMode, _modelID)

                getNonModelDependentComps(_installationListDT, tempDS)

            Catch ex As Exception

            End Try
        End If
		loadListToCLB(_installationListDT)

	End Sub

	''' <summary>
	''' Adds each row whose is_installed is 0 as an unchecked item, in table order, which
	''' installComponents relies on. A row with id "3" reveals the advanced checkbox. An error,
	''' including a missing table, leaves the list as built so far.
	''' </summary>
	Private Sub loadListToCLB(ByVal intallationList As DataTable)

		Dim installComponents() As DataRow
		Try
			installComponents = intallationList.Select("is_installed=0")


			For Each installcomponent As DataRow In installComponents
				If installcomponent("id") = "3" Then
					advancedCB.Visible = True
				End If
				Me.installationsCLB.Items.Add(installcomponent("name"), False)
			Next
		Catch ex As Exception
		End Try

	End Sub
	''' <summary>
	''' Walks _installationListDT and runs each unticked missing component through the updater's
	''' runExe, found by reflection, with the component's location resolved under the installation
	''' utility path. Stops at the first missing file, ini failure or nonzero runExe result, then
	''' sets the label and buttons from the number of unticked items. A cancel during a pause
	''' returns at once without that update.
	''' </summary>
	Public Sub installComponents()
		Dim redirectPath As String
		Dim tempInstallations As New updater.installations
		Dim installedCheck As Boolean
		Dim currentComponentIndex As Integer = 0
		Dim currentComponent As Integer = 0
		' Stays -1 unless a command returns nonzero; then holds that component's id for the error
		' lookup after the loop.
		Dim currentComponentId As Integer = -1
		Dim datasmashResult As Integer
		Try
			Dim desktopInstallationUtilityPath As String = MainForm.getIntendedInstallationUtilityPath()

			Dim method As System.Reflection.MethodInfo
			Me.infoLabel.Text = "Installing Components..." & Environment.NewLine
			Me.installButton.Enabled = False

			For Each currentComponentRow As DataRow In _installationListDT.Rows
				' While MainForm.pause is set, spins on DoEvents so the UI keeps responding, and
				' MainForm.cancel during the pause ends the method. The same wait is repeated
				' before dispatch, after the command and after each row.
				If MainForm.pause Then
					Do
						Application.DoEvents()
						If MainForm.cancel Then
							_currentlyInstalling = false
							Exit Sub
						End If
						Application.DoEvents()
					Loop While MainForm.pause
				End If
				' Table rows and list items are matched by position: the list holds one item per
				' row whose is_installed is 0, in table order, and the index advances only for
				' those rows. Unchecked items are the ones to install.
				If Not currentComponentRow("is_installed").ToString = "0" Then Continue For
				' Ticked items are skipped but still advance currentComponentIndex below.
				If Not Me.installationsCLB.GetItemChecked(currentComponentIndex) Then
					method = tempInstallations.GetType.GetMethod("runExe")
					redirectPath = IO.Path.Combine(desktopInstallationUtilityPath, currentComponentRow("location"))
					' A missing file ends the loop but still falls through to the summary, so the
					' button then offers to resume.
					If Not File.Exists(redirectPath) Then
						MessageBox.Show("Installation could not be compeleted." & Environment.NewLine _
										& "A file was missing for the " & currentComponentRow("name") & " component", "Missing Installation File", MessageBoxButtons.OK)
						_currentlyInstalling = False
						Exit For
					End If

					If Not method Is Nothing Then

						infoLabel.Text = "Installing ... " & Environment.NewLine & "   " & currentComponentRow("name").ToString
						Application.DoEvents()

						' The first semicolon field selects the action; the remaining fields are
						' its arguments.
						Dim instructions() As String = currentComponentRow("command").ToString.Split(";")
						If MainForm.pause Then
							Do
								Application.DoEvents()
								If MainForm.cancel Then
									_currentlyInstalling = False
									Exit Sub
								End If
								Application.DoEvents()
							Loop While MainForm.pause
						End If

						_currentlyInstalling = True
						Select Case instructions(0).ToLower
							Case "transfer_file"
								' The whole path is lowercased before the token is replaced, so
								' destination "*InstallDirectory*\Bin" with file "x.dll" becomes
								' appPath & "\bin\x.dll", with only appPath keeping its case. This
								' action copies the file and does not call runExe.
								Dim destinationFilePath As String = IO.Path.Combine(currentComponentRow("destination_folder"), currentComponentRow("file_name"))
								If destinationFilePath.ToLower.Contains("*installdirectory*") Then
									destinationFilePath = destinationFilePath.ToLower.Replace("*installdirectory*", MainForm._appInfo.appPath)
								End If
								tempInstallations.installation_transfer_file(redirectPath, destinationFilePath)

							' The fields after edit_ini are an XML source name and an output ini
							' name, both in the folder of the location file, then a section name
							' and replacement text. For example
							' "edit_ini;src.xml;app.ini;Paths;*installdirectory*\data" writes
							' app.ini with every line under [Paths] set to appPath & "\data", and
							' other sections unchanged. runExe then runs the location file with an
							' empty argument.
							Case "edit_ini"
								Dim RowIndexToReplace As String
								Dim iniSet As New DataSet
								Dim currentCommandString As String
								Dim textToReplaceInRow As String
								Dim iniFileName As String
								Dim iniFilePath As String
								Dim iniFileInfo As FileInfo
								Dim ReturnValue As Integer
								Dim iniFileStreamWriter As StreamWriter = Nothing
								Try
									iniFileInfo = New FileInfo(IO.Path.Combine(desktopInstallationUtilityPath, currentComponentRow("location")))
									iniFilePath = IO.Path.Combine(iniFileInfo.DirectoryName, instructions(1))
									iniFileName = instructions(2)
									RowIndexToReplace = instructions(3)
									currentCommandString = instructions(4)

									If currentCommandString.ToLower.Contains("*installdirectory*") Then
										textToReplaceInRow = currentCommandString.ToLower.Replace("*installdirectory*", MainForm._appInfo.appPath)
									Else
										textToReplaceInRow = currentCommandString
									End If

									' The XML source is read before the target ini file is
									' created or truncated.
									iniSet.ReadXml(iniFilePath)

									Dim iniFileStream As New FileStream(iniFileInfo.DirectoryName & System.IO.Path.DirectorySeparatorChar & iniFileName, IO.FileMode.Create, IO.FileAccess.Write)

									iniFileStreamWriter = New StreamWriter(iniFileStream)

									' Each DataTable becomes a [section] header, followed by the
									' first column of each of its rows, one per line, and a blank
									' line.
									For Each table As DataTable In iniSet.Tables

										iniFileStreamWriter.WriteLine("[" + table.TableName + "]")

										For Each currentRow As DataRow In table.Rows
											' Section names are compared without regard to case.
											If table.TableName.ToLower = RowIndexToReplace.ToLower Then
												currentRow(0) = textToReplaceInRow
											End If
											iniFileStreamWriter.WriteLine(currentRow(0).ToString)
										Next

										iniFileStreamWriter.WriteLine("")
									Next
									iniFileStreamWriter.Close()
								Catch ex As Exception
									' On any failure the writer is closed if it was opened, the
									' error is shown and the loop ends.
									If iniFileStreamWriter IsNot Nothing Then iniFileStreamWriter.Close()
									MessageBox.Show("Installation could not be compeleted." & Environment.NewLine _
										& "The ini file for the " & currentComponentRow("name") & " component could not be written: " & ex.Message)
									_currentlyInstalling = False
									Exit For
								End Try
								datasmashResult = method.Invoke(tempInstallations,
												System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType,
												Nothing,
												New Object() {redirectPath, ""}, Nothing)

							' The SQL version is the third space-separated word of the component
							' name, so "A B 12" gives 12. A name without a numeric third word
							' throws, and the error is rethrown from this method.
							Case "sql_install"
								Dim sqlInstallationString As String = instructions(1)
								Dim sqlVersion As Integer
								sqlVersion = CInt(currentComponentRow("name").split(" ")(2))
								MainForm._dbcInfo.installationSqlVersion = sqlVersion
								' Only the advanced path keeps the parsed version; with the
								' checkbox clear it is overwritten by _defaultSQLLanguage. The
								' dialog opens only while the stored password equals
								' _defaultPassword, and its string, password and language are used
								' only when it was not cancelled and returned a non-empty string.
								If advancedCB.Checked Then
									If MainForm._dbcInfo.password = _defaultPassword Then
										Dim sqlAdvancedForm As New FormSQLAdvanced
										sqlAdvancedForm.formInitialize(sqlInstallationString, sqlVersion)
										sqlAdvancedForm.ShowDialog()
										If Not sqlAdvancedForm._cancelled Then
											If Not sqlAdvancedForm._installStr = "" Then
												sqlInstallationString = sqlAdvancedForm._installStr
												MainForm._dbcInfo.password = sqlAdvancedForm._newPassword
												MainForm._dbcInfo.installationSqlVersion = sqlAdvancedForm._installedLanguage
											End If
										End If
									End If
								Else
									MainForm._dbcInfo.installationSqlVersion = _defaultSQLLanguage
								End If
								datasmashResult = method.Invoke(tempInstallations,
												System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType,
												Nothing,
												New Object() {redirectPath, sqlInstallationString}, Nothing)
							' Any other action passes its own first field as runExe's argument.
							Case Else
								Dim utilityString As String = instructions(0)
								datasmashResult = method.Invoke(tempInstallations,
												System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType,
												Nothing,
												New Object() {redirectPath, utilityString}, Nothing)
						End Select

						_currentlyInstalling = False
						' A nonzero result records the component id and ends the loop, leaving the
						' remaining components for a resumed run.
						If Not datasmashResult = 0 Then
							currentComponentId = CInt(currentComponentRow("id"))
							Exit For
						End If

						If MainForm.pause Then
							Do
								Application.DoEvents()
								If MainForm.cancel Then
									_currentlyInstalling = False
									Exit Sub
								End If
								Application.DoEvents()
							Loop While MainForm.pause
						End If

                        ' Re-runs the component's is-installed check with the same reflection
                        ' scheme, but each parameter is lowercased and has *installdirectory*
                        ' replaced by appPath. A method name that is not found counts as
                        ' installed.
                        method = tempInstallations.GetType.GetMethod(currentComponentRow("is_installed_call"))
						If method Is Nothing Then
							installedCheck = True
						Else
							Dim args As String() = currentComponentRow("is_installed_call_parameters").ToString.Split(";")


							If args.Length = 1 And args(0) = "" Then
								installedCheck = method.Invoke(tempInstallations, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType, Nothing, Nothing, Nothing)

							Else
								For i As Integer = 0 To args.Length - 1

									args(i) = args(i).ToLower.Replace("*installdirectory*", MainForm._appInfo.appPath)

								Next
								installedCheck = method.Invoke(tempInstallations, System.Reflection.BindingFlags.InvokeMethod Or System.Reflection.BindingFlags.SuppressChangeType, Nothing, args, Nothing)

							End If

						End If
                        Application.DoEvents()
                        ' This tick makes a later click skip the item, and the summary counts it.
                        If installedCheck Then
                            installationsCLB.SetItemChecked(currentComponentIndex, True)
                        Else
                            installationsCLB.SetItemChecked(currentComponentIndex, False)
                        End If

                    End If

				End If
				currentComponentIndex += 1

				If MainForm.pause Then
					Do
						Application.DoEvents()
						If MainForm.cancel Then
							_currentlyInstalling = False
							Exit Sub
						End If
						Application.DoEvents()
					Loop While MainForm.pause
				End If

			Next
			_currentlyInstalling = False
			' The message and caption for the failing id come from comp_error.rif; nothing is
			' shown when the text is empty.
			If Not currentComponentId = -1 Then
				Dim temp As String = ""
				Dim headerTemp As String = ""
				tempInstallations.getErrorMessageFromComponentID(_componentErrorXMLPath, currentComponentId, temp, headerTemp)
				If Not temp = "" Then
					MessageBox.Show(temp, headerTemp, MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
			End If
			' Any unticked item leaves the form in resume mode with Next hidden; otherwise the
			' install button is hidden and MainForm's Next and Cancel become available.
			If Me.installationsCLB.Items.Count - installationsCLB.CheckedItems.Count > 0 Then
				infoLabel.Text = "Some components could not be installed." & Environment.NewLine _
					& "Please click on the ""Resume Components"" button" & Environment.NewLine _
					& "to Install them."
				Me.installButton.Text = "Resume Installation"
				Me.installButton.Enabled = True
				Me.MainForm.nextPB.Visible = False

			Else
				infoLabel.Text = "All required components were installed. " & Environment.NewLine _
					& "Please click ""Next"" button" & Environment.NewLine _
					& "to continue installation."
				Me.installButton.Enabled = False
				Me.installButton.Visible = False
				Me.MainForm.nextPB.Visible = True
				Me.MainForm.cancelPB.Enabled = True
			End If
		Catch ex As Exception
			' Errors go to the caller; the click handler's Finally still restores the checkbox and
			' the Sentinel folder.
			Throw ex
		End Try
	End Sub

	''' <summary>
	''' Copies the startup folder's redistributables subfolder into a redistributables folder under
	''' the installation utility path, creating it first. Nothing happens when the source folder is
	''' absent, and any error is ignored. label is late-bound, so any object with a text property
	''' can receive the status.
	''' </summary>
	Sub transferRedistributables(ByVal updaterDLLPath As String, Optional ByRef label As Object = Nothing)
		Dim currentRedist As String = Path.Combine(Application.StartupPath, "redistributables")
		Dim destinationRedist As String = Path.Combine(MainForm.getIntendedInstallationUtilityPath(), "redistributables")


		Try
			If Directory.Exists(currentRedist) Then

				Dim tempInstallations As New updater.installations

				If Not label Is Nothing Then
					label.text = "Transferring Necessary Files ..."
					Application.DoEvents()
				End If

				If Not Directory.Exists(destinationRedist) Then
					Directory.CreateDirectory(destinationRedist)
				End If

				tempInstallations.copyDirectory(currentRedist, destinationRedist, Nothing, Nothing, Nothing)
			End If

		Catch ex As exception

		End Try
	End Sub
End Class
