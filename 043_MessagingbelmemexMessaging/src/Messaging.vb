' Routes named requests from the host application to the MessagingInterface instance, and also
' holds message text and a list of attachments. The host first hands over the UI form, the pdo
' object and the assembly location through the setters. methodInterface then reads the active
' asset from that UI. For requests not raised by the server, it checks through pdo that the asset
' still exists. It copies the same references onto MessagingInterface, and a Select Case on the
' lower-cased request name calls the matching routine, returning its result or Nothing. The shared
' attach helper turns a file into a Base64 string.
Imports belmemex.util.methodInterfaceObjects
Imports System.IO
Imports belmemex.util
Imports belmemex.util.Business_Rules

Public Class Messaging
    Private m_ui As Object
    Private pdo As Object
    Private report As Object
    ''' <summary>
    ''' Obtained once in the constructor; methodInterface refreshes its UI, pdo and location
    ''' references before every dispatch.
    ''' </summary>
    Dim componentInterface As MessagingInterface
    Friend Shared name As String = "Messaging"
    ''' <summary>
    ''' Shared, so setLocation on any instance changes the value passed on by every instance.
    ''' </summary>
    Public Shared assemblyLocation As String
        Public WriteOnly Property setLocation() As String
            Set(ByVal Value As String)
                assemblyLocation = Value
            End Set
        End Property

        ''' <summary>
        ''' Although ByRef, only the object reference is stored; methodInterface calls getAssetCount
        ''' on it late-bound.
        ''' </summary>
        Public Sub setpdoRef(ByRef pdo As Object)
            Me.pdo = pdo
        End Sub

        Public Sub setUiRef(ByRef UI As System.Windows.Forms.Form)
            Me.m_ui = UI
        End Sub

        Public WriteOnly Property setReportRef() As Object
            Set(ByVal Value As Object)
                Me.report = Value
            End Set
        End Property

    ''' <summary>
    ''' RTF and Text read and write this same string; richcontent only records which setter ran
    ''' last.
    ''' </summary>
    Protected content As String
    Protected richcontent As Boolean
    Protected attached_items As New ArrayList
    Public Sub New()
        componentInterface = MessagingInterface.GetInstance
    End Sub
    Public Property RTF() As String
        Get
            Return content
        End Get
        Set(ByVal Value As String)
            richcontent = True
            content = Value

        End Set
    End Property
    Public Property Text() As String
        Get
            Return content
        End Get
        Set(ByVal Value As String)
            richcontent = False
            content = Value

        End Set
    End Property

    ''' <summary>
    ''' Returns the live list itself, so changes made by callers alter this object's attachments;
    ''' remove expects every item to be an Attachment.
    ''' </summary>
    Public ReadOnly Property AttachedItems() As System.Collections.ArrayList
        Get
            Return attached_items
        End Get
    End Property


    'returns the databinary object of the specified file if successful
    Public Shared Function attach(ByVal filename As String) As String
        ' Reads the whole file through filetoBinary and encodes it; a read failure that leaves no
        ' data gives an empty string, and other exceptions are rethrown.
        Try
            Dim blob As String

            Dim path() As String = filename.Split(New Char() {"/"c, CChar(System.IO.Path.DirectorySeparatorChar & System.IO.Path.DirectorySeparatorChar)})

            Dim filedata As Byte() = Nothing
            Try
                filedata = Global.belmemex.util.General.filetoBinary(filename)
            Catch
                If filedata Is Nothing Then
                    Return ""
                End If
            End Try

            ' Base64 turns every 3 bytes into 4 characters, so a 6-byte file yields an 8-character
            ' string.
            blob = System.Convert.ToBase64String(filedata)

            Return blob

        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function remove(ByVal attname As String) As Boolean
        ' CChar keeps only the first character, so the split characters are '/' and the platform
        ' separator; "C:\files\report.pdf" on Windows ends in "report.pdf".
        Dim path() As String = attname.Split(New Char() {"/"c, CChar(System.IO.Path.DirectorySeparatorChar & System.IO.Path.DirectorySeparatorChar)})
        Dim basename As String = path(path.Length - 1)
        Dim toremove As Attachment = Nothing
        ' Name comparison is exact and case-sensitive, and only the first match is taken.
        For Each x As Attachment In AttachedItems
            If x.Name = basename Then
                toremove = x
                ' The loop is left before removing, because removing from the ArrayList while
                ' enumerating it would throw.
                Exit For
            End If
        Next

        If toremove Is Nothing Then
            Return False
        Else
            AttachedItems.Remove(toremove)
            Return True
        End If
    End Function

    Public Function methodInterface(ByVal interface_name As String, ByRef interface_object As Object) As Object
        ' Normalised so callers may pass any case or padding: " ComposeScheduleMsg " becomes
        ' "composeschedulemsg".
        interface_name = interface_name.Trim.ToLower

        ' Names in this list skip the asset checks below; "closecomponent" has no Case further
        ' down, so it only refreshes the interface references and returns Nothing.
        Dim fromserver() As String = {"closecomponent", "showmessagestartup", "insertnewassetmsgs", _
                                     "siteselectionnotification", "segmentselectionnotification", "insertnewuseraatmpmsgs"}
        Dim belongs_to_server As Boolean = False

        ' Late-bound reads on m_ui, so setUiRef must have been called first.
        Dim active_asset_UUID As String = m_ui.activeSelection.asset.asset_UUID
        Dim active_asset_org_site As String = m_ui.activeSelection.asset.asset_org_site

        'case if no asset is selected we show the normal startup mode
        If interface_name = "showinterfaceselection" And active_asset_UUID Is Nothing And active_asset_org_site Is Nothing Then
            ' "showmessagestartup" is in the server list, so redirecting here also skips the asset
            ' checks when nothing is selected.
            interface_name = "showmessagestartup"
        End If

        For i As Integer = 0 To fromserver.Length - 1
            If fromserver(i).ToLower = interface_name Then
                belongs_to_server = True
                Exit For
            End If
        Next

        If Not belongs_to_server Then

            Try

                ' Only when both values are Nothing: then only "composeschedulemsg" can go on,
                ' taking site and UUID from the request object; every other name returns Nothing.
                If active_asset_org_site Is Nothing And active_asset_UUID Is Nothing Then
                    'one more check for missing asset_uuid values
                    If interface_object Is Nothing Then
                        Return Nothing
                    End If

                    If interface_name = "composeschedulemsg" Then
                        active_asset_org_site = interface_object.AssetOrgSite
                        active_asset_UUID = interface_object.AssetUUID
                    Else
                        Return Nothing
                    End If
                End If



                'ensure the asset still exists
                Select Case CInt(pdo.getAssetCount(active_asset_org_site, active_asset_UUID))
                ' A count of 0 means the asset was removed on the server; any other count lets the
                ' request continue.
                Case 0
                    InformUser.Warning(Global.belmemex.util.MultiLang.Translate("This Asset has been deleted"), Global.belmemex.util.MultiLang.Translate("Deleted Asset"))
                    Return Nothing
                End Select
            Catch ex As Exception
                ' Any exception in this block, from pdo or from late-bound reads on
                ' interface_object, ends up here and stops the request.
                InformUser.Warning(Global.belmemex.util.MultiLang.Translate("Could not gather information on the Asset."), Global.belmemex.util.MultiLang.Translate("Server connection"))
                Return Nothing
            End Try
        End If

        ' Copied before each dispatch so the interface always works with the current UI, pdo and
        ' location.
        componentInterface.setUiRef(m_ui)
        componentInterface.setpdoRef(pdo)
        componentInterface.setLocation = assemblyLocation
        ' The Case labels are lowered at run time to match the normalised name, so
        ' "insertNewAssetMsgs".ToLower matches "insertnewassetmsgs".
        Select Case interface_name

            Case "showinterfaceselection"
                componentInterface.initFormNotes(False)

            Case "insertNewAssetMsgs".ToLower
                Dim params As insertNewAssetMsgs = interface_object
                Return componentInterface.insertNewAssetMsgs(params.as_db_site, params.as_db_id, params.As_Type_Code, params.segment_site, params.AssetUUID)

            Case "removeAssetMsgs".ToLower
                ' interface_object is indexed late-bound; its first two elements are passed in
                ' order.
                Return componentInterface.removeAssetMsgs(interface_object(0), interface_object(1))

            Case "insertNewUserAATmpMsgs".ToLower
                Dim params As userAAMessageInterfaceObject = interface_object
                Return componentInterface.insertNewUserAATmpMsgs(params.belmemex_as_type_id, params.user_g_aa_id)

            Case "composeHealthLevelChangeMsg".ToLower
                Dim params As assethealthlevelchange = interface_object
                Return componentInterface.composeHealthLevelChangeMsg(params.new_HealthLevelID, params.new_HealthLevelName, _
                                                                            params.old_HealthLevelID, params.old_HealthLevelName, _
                                                                            params.asset_org_site, params.asset_UUID)
            Case "composeWarningLevelChangeMsg".ToLower
                Dim params As composeWarningLevelChangeMsg = interface_object
                Return componentInterface.composeWarningLevelChangeMsg(params.msgText, params.AssetOrgSite, params.asset_UUID, params.belmemex_as_sect_id)
            Case "composeDiagnosticMsg".ToLower
                Dim hasrights As Boolean = True
                ' In plain mode, with no asset, segment or site, the rights check is skipped and
                ' composing is allowed.
                If m_ui.activeSelection.appMode <> AppMode.plain_no_asset_no_segment_no_site Then
                    hasrights = m_ui.activeselection.agentrights.checkRights(agentRightsEnum.UserCanComposeAssetMsg)
                End If
                If hasrights = False Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Not authorized to compose messages for assets in this site."), Global.belmemex.util.MultiLang.Translate("Authorization Required"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return Nothing
                End If
                ' The result is not returned; this case falls through to the final Return Nothing.
                componentInterface.composeDiagnosticMsg(interface_object)

            Case "composeGeneralMessage".ToLower
                componentInterface.ComposeAssetMessage()

            Case "composeScheduleMsg".ToLower
                Return componentInterface.composeScheduleMsg(interface_object)

            Case "composeScheduleAudit".ToLower
                componentInterface.composeAudit(interface_object)
            Case "AssetSelectionNotification".ToLower 'this is the routine what react on an Asset UUID change = selected new asset
                componentInterface.AssetSelectionNotification()
            Case "segmentselectionnotification".ToLower 'this is the routine what react on an segment  change = selected new segment
                componentInterface.SegmentSelectionNotification()
            Case "siteselectionnotification".ToLower 'this is the routine what react on an site  change = selected new site
                componentInterface.SiteSelectionNotification()
            Case "showMessageStartup".ToLower
                componentInterface.initFormNotes(True)
            Case "updateFormNotesScheduleDisplay".ToLower
                componentInterface.updateFormNotesScheduleDisplay()
        End Select

        ' Reached by cases without their own Return and by names that match no Case.
        Return Nothing

    End Function
End Class
