' Fills a read-only information screen from three XML files: a dss file whose path is passed in,
' techComp.def in the Req folder under the startup path, and setup.isn beside the executable.
' formInitialize reads the dss file first, and only when it loads does it read the other two; the
' def file maps the dss component numbers to display names. Back passes MainForm and MyParent to
' ClassEvents before closing, while CloseForm clears both references and then closes. Labels
' filled before an exception keep their text.
Imports System.IO
Imports BelmeMex.util

Public Class FormInformation

    ''' <summary>
    ''' Back passes both of these to ClassEvents.Back, so they should be set before Back is called.
    ''' </summary>
    Public MyParent As Object
    Public MainForm As Object

    Private _dssDS As DataSet
    Private _isnDS As DataSet
    Private _techCompPath As String = Path.Combine(Application.StartupPath, "Req", "techComp.def")
    Private _isnPath As String = Application.StartupPath & Path.DirectorySeparatorChar & "setup.isn"

    Public Sub Back()
        ClassEvents.Back(MainForm, MyParent)
        Me.Close()
        Me.Dispose()
    End Sub

    Public Sub CloseForm()
        Me.MyParent = Nothing
        Me.MainForm = Nothing
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Returns False when the dss file yields Nothing or when any step throws, and True otherwise.
    ''' </summary>
    Public Function formInitialize(ByVal dss_full_path As String) As Boolean
        Dim success As Boolean = True
        Dim currentPath As String = Application.StartupPath
        Dim maincomponents As String = ""
        Dim actComps As String = ""

        companyTB.ReadOnly = True
        modeTB.ReadOnly = True
        installedTB.ReadOnly = True
        installedTechsTB.ReadOnly = True
        featuresTB.ReadOnly = True
        appTB.ReadOnly = True
        modelTB.ReadOnly = True
        serialTB.ReadOnly = True
        dbVersionTB.ReadOnly = True

        _dssDS = New DataSet
        _isnDS = New DataSet
        Try
            _dssDS = General.getEncodedXMLFileWithUnknownEncoding(dss_full_path)
            If _dssDS IsNot Nothing Then ''json dss might not exist
                ' In KIMSS mode the features list moves into the model label's position and the
                ' model, serial and installed-tech controls are hidden; the hidden labels are
                ' still filled below.
                If _dssDS.Tables.Item("appmode").Rows.Item(0).Item("mode") = AppMode.KIMSS Then
                    featuresLabel.Location = modelLabel.Location
                    activatedFeaturesLB.Location = modelLB.Location
                    modelLabel.Visible = False
                    modelLB.Visible = False
                    serialNumberLB.Visible = False
                    serialLabel.Visible = False
                    installedTechLB.Visible = False
                    installedTechsLabel.Visible = False

                End If
                ' Each of these tables needs at least one row; a missing table or row throws, so
                ' the method returns False.
                serialNumberLB.Text = _dssDS.Tables.Item("serial").Rows.Item(0).Item("number")
                modelLB.Text = _dssDS.Tables.Item("model").Rows.Item(0).Item("name")
                licensedToLB.Text = _dssDS.Tables.Item("license_to").Rows.Item(0).Item("name")
                appModeLB.Text = _dssDS.Tables.Item("appmodename").Rows.Item(0).Item("name")

                ' The check is case-insensitive, so C:\App\Prog\bin climbs to C:\App\Prog and then
                ' to C:\App, while C:\App\Prog climbs once to C:\App.
                If currentPath.ToLower.EndsWith("bin") Then
                    currentPath = Directory.GetParent(currentPath).ToString
                End If
                currentPath = Directory.GetParent(currentPath).ToString
                installedDirectoryLB.Text = currentPath

                ' The mce and emax tech names are joined by a newline when both exist; if neither
                ' exists the label is empty.
                If _dssDS.Tables.Contains("mce") Then
                    maincomponents = maincomponents & _dssDS.Tables.Item("mce").Rows.Item(0).Item("tech_type_name")
                End If
                If _dssDS.Tables.Contains("emax") Then
                    If maincomponents <> "" Then
                        maincomponents = maincomponents & Environment.NewLine
                    End If
                    maincomponents = maincomponents & _dssDS.Tables.Item("emax").Rows.Item(0).Item("tech_type_name")
                End If
                installedTechLB.Text = maincomponents

                If File.Exists(_techCompPath) Then
                    Dim _techDefDS As New DataSet
                    _techDefDS = General.getEncodedXMLFileWithUnknownEncoding(_techCompPath)

                    If _techDefDS IsNot Nothing Then
                        If _dssDS.Tables.Contains("componentAccess") Then
                            For Each dr As DataRow In _dssDS.Tables.Item("componentAccess").Rows
                                Dim st As DataRow()
                                ' Single quotes are doubled so the number stays a valid literal in
                                ' the Select filter. Only the first matching row's name is used,
                                ' and numbers with no match are skipped.
                                st = _techDefDS.Tables.Item("componentAccess").Select("componentNumber='" & dr("componentNumber").ToString().Replace("'", "''") & "'")
                                If st.Length > 0 Then
                                    If actComps <> "" Then
                                        actComps = actComps & Environment.NewLine
                                    End If
                                    actComps = actComps & st(0).Item("componentName")
                                End If
                            Next
                        End If
                    End If

                Else
                    ' When the def file is missing, a translated placeholder replaces the names,
                    ' and added components are still appended after it.
                    actComps = MultiLang.Translate("*Missing .def file*")
                End If
                ''check for added_component
                If _dssDS.Tables.Contains("added_component") Then
                    For Each dr As DataRow In _dssDS.Tables.Item("added_component").Rows
                        If actComps <> "" Then
                            actComps = actComps & Environment.NewLine
                        End If
                        ' Each added component is shown as its name and version separated by a
                        ' space.
                        actComps = actComps & dr.Item("component_name") & " " & dr.Item("version")
                    Next
                End If
                activatedFeaturesLB.Text = actComps

                ' If setup.isn does not load, the version labels are left unchanged and the method
                ' can still return True.
                _isnDS = General.getEncodedXMLFileWithUnknownEncoding(_isnPath)
                If _isnDS IsNot Nothing Then
                    Dim isnAllData As String = ""
                    With _isnDS.Tables.Item("AppInfo").Rows.Item(0)
                        dbVersionLB.Text = .Item("db_version")
                        isnAllData = .Item("name") & " " & .Item("version")
                        ' sp_version and sr_version are optional columns, and each is appended
                        ' only when present and non-empty. For example, name "App", version "5"
                        ' and sp "2" give "App 5 Service Pack 2".
                        If _isnDS.Tables.Item("AppInfo").Columns.Contains("sp_version") Then
                            If Not .Item("sp_version") = "" Then
                                isnAllData = isnAllData & " Service Pack " & .Item("sp_version")
                            End If
                        End If
                        If _isnDS.Tables.Item("AppInfo").Columns.Contains("sr_version") Then
                            If Not .Item("sr_version") = "" Then
                                isnAllData = isnAllData & " SR " & .Item("sr_version")
                            End If
                        End If
                        appInfoLB.Text = isnAllData
                    End With
                End If
            Else
                success = False
            End If


        Catch ex As Exception
            success = False
        End Try

        Return success
    End Function
End Class
