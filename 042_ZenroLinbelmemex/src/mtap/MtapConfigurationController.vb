' Links the MTAP read from the attached hardware to the asset the main window has selected. Two
' store interfaces reach the same links, one from the asset side and one from the MTAP side. The
' hardware id is read at construction. Each link or unlink then confirms with the user, calls the
' Mtap or AssetMtap object, pushes the selection to AssetManager and re-reads the hardware so both
' objects are rebuilt.
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.Hardware.Mtap
Imports Util
Imports belmemex.util

Namespace mtap

    ''' <summary>
    ''' Asset-side view of the links, looked up by type id and org site; each AssetMtap gets it.
    ''' </summary>
    Public Interface IMtapAssetSegmentLinkDataStore
        Function GetLink(typeId As String, typeOrgSite As String) As DataSet
        Sub RemoveLink(typeId As String, typeOrgSite As String)
        Sub LinkToMtap(mtapId As Integer, typeId As String, typeOrgSite As String)
    End Interface

    ''' <summary>
    ''' MTAP-side view of the links, keyed by the integer MTAP id; each Mtap built here gets it.
    ''' </summary>
    Public Interface IMtapLinkDataStore
        Function GetLink(mtapId As Integer) As DataSet
        Sub RemoveLink(mtapId As Integer)
        Sub LinkToType(mtapId As Integer, typeId As String, typeOrgSite As String)
    End Interface

    Public Class MtapConfigurationController
        Inherits Global.belmemex.util.BelmemexController

        Private _assetDataStore As IMtapAssetSegmentLinkDataStore
        Private _mtapDataStore As IMtapLinkDataStore
        Private _mtapReader As MtapHardwareInterface
        ''' <summary>
        ''' _mtap and _asset are replaced on every ReadHardwareMtapId, so objects taken earlier from
        ''' the Mtap or CurrentSelectedAsset properties are not updated after a link change.
        ''' </summary>
        Private _mtap As Mtap
        Private _asset As AssetMtap
        Private _assetUUID As String = ""
        Private _assetOrgSite As String = ""


        Public Sub New(ByRef refs As ReferenceObjects, typeDataStore As IMtapAssetSegmentLinkDataStore, mtapDataStore As IMtapLinkDataStore)
            MyBase.New(refs)
            _assetDataStore = typeDataStore
            _mtapDataStore = mtapDataStore
            ' The reader comes from the UI component MCIRunM, and the id is read at once so _mtap
            ' is set before any public member dereferences it.
            _mtapReader = New MtapHardwareInterface(UI.getcomponentref("MCIRunM"))
            ReadHardwareMtapId()
        End Sub

        Public Sub ReadHardwareMtapId()
            Dim id As Integer = _mtapReader.ReadHardwareMtapId()
            SetupCurrentInfo(id)
        End Sub

        Public Sub SetupCurrentInfo(mtapId As Integer)
            ' _mtap is built before the Try, so it is set even when reading ActiveAsset throws.
            _mtap = New Mtap(mtapId, _mtapDataStore)
            Try
                _assetUUID = ActiveAsset.asset_UUID
                _assetOrgSite = ActiveAsset.asset_org_site
                ' With no org site the method returns without touching _asset, so the asset object
                ' from the previous read stays.
                If _assetOrgSite Is Nothing Then Exit Sub
                ' An empty UUID means no asset is selected; _asset becomes Nothing, which turns
                ' LinkMtapToCurrentSelectedAsset into a no-op and makes
                ' isMtapLinkedToActiveSelection return False.
                If String.IsNullOrEmpty(_assetUUID) Then
                    _asset = Nothing
                Else
                    _asset = New AssetMtap(_assetUUID, _assetOrgSite, _assetDataStore)
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End Sub

        Private Sub UpdateActiveSelection(assetOrgSiteId As String, linkedId As String)
            Dim assetManager = References.GetComponentRef("AssetManager")
            ' Segment fields come from ActiveAsset; only the asset org site and UUID come from the
            ' arguments.
            Dim segmentAndAsset = New Global.belmemex.util.methodInterfaceObjects.SegmentAndAssetInfo() With {
                .AssetOrgSite = assetOrgSiteId,
                .SegmentSite = ActiveAsset.asset_segmentsite,
                .SegmentUUID = ActiveAsset.asset_segment_uuid,
                .AssetUUID = linkedId
            }
            assetManager.methodinterface("updateAssetActiveSelections", segmentAndAsset)
        End Sub

        Public Sub LinkMtapToCurrentSelectedAsset()
            If _asset Is Nothing Then Exit Sub
            If ShouldRemoveExistingLinkIfExists(_asset, _mtap) Then
                ' Links the asset to the id of the MTAP last read from the hardware.
                _asset.LinkToMtap(Mtap.MtapId)
                UpdateActiveSelection(_asset.AssetOrgSite, _asset.AssetUUID)
                ReadHardwareMtapId()
            End If
        End Sub

        Public Sub RemoveCurrentMtapLinkToAsset()
            If AskUser.OkCancelQuestion(MultiLang.TranslateFormat("Unlink MTAP #{0} from {1}?", _mtap.MtapId, _mtap.LinkedName), MultiLang.Translate("Remove Link")) = AskUser.QuestionResponse.OkButton Then
                _mtap.RemoveLink()
                UpdateActiveSelection(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
                ReadHardwareMtapId()
            End If
        End Sub

        Public Sub RemoveCurrentAssetLinkToMtap()
            ' _asset is used without a Nothing check, so this needs an asset selected with a
            ' non-empty UUID.
            If AskUser.OkCancelQuestion(MultiLang.TranslateFormat("Unlink MTAP #{0} from {1}?", _asset.MtapId, _asset.AssetName), MultiLang.Translate("Remove Link")) = AskUser.QuestionResponse.OkButton Then
                _asset.RemoveLink()
                UpdateActiveSelection(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)
                ReadHardwareMtapId()
            End If
        End Sub

        Public Function isMtapLinkedToActiveSelection() As Boolean
            If _asset Is Nothing Then Return False
            ' True only when both the org site and the UUID of the MTAP's link equal the selected
            ' asset's; a matching UUID under another org site gives False.
            If _mtap.LinkedOrgSiteId = _asset.AssetOrgSite Then
                If _mtap.LinkedId = _asset.AssetUUID Then
                    Return True
                End If
            End If
            Return False
        End Function

        Public Function EnterMtapManually() As Boolean
            Dim mtapId As Object = Nothing
            If _asset IsNot Nothing AndAlso _asset.isLinked() Then
                mtapId = _asset.MtapId
            End If
            ' The asset's current MTAP id, or Nothing when it is unlinked, goes to AssetManager;
            ' the answer is converted to Integer, and zero or less counts as no entry.
            Dim tempMtapId As Integer = References.GetComponentRef("AssetManager").methodInterface("mtap.enterMtapManually", New Object() {mtapId})
            If tempMtapId > 0 AndAlso _asset IsNot Nothing Then
                Dim tempMtap As New Mtap(tempMtapId, _mtapDataStore)
                ' The typed MTAP, not the hardware's, is checked and linked; afterwards
                ' ReadHardwareMtapId still resets _mtap to the hardware's id.
                If ShouldRemoveExistingLinkIfExists(_asset, tempMtap) Then
                    _asset.LinkToMtap(tempMtap.MtapId)
                    UpdateActiveSelection(_asset.AssetOrgSite, _asset.AssetUUID)
                    ReadHardwareMtapId()
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        Private Function ShouldRemoveExistingLinkIfExists(asset As AssetMtap, mtap As Mtap) As Boolean
            ' Returns True without asking when neither side is linked; otherwise Cancel gives
            ' False. For example, an asset on MTAP #3 and an unlinked MTAP #5 reach the second
            ' question, naming 3 and 5.
            If asset.isLinked() And mtap.isLinked() Then
                If AskUser.OkCancelQuestion(MultiLang.TranslateFormat("Linking to {0} will remove MTAP #{1} from asset {2}. Continue?", asset.AssetName, mtap.MtapId, mtap.LinkedName), MultiLang.Translate("Link MTAP")) = AskUser.QuestionResponse.OkButton Then
                    Return True
                End If
                Return False
            End If
            If asset.isLinked() Then
                If AskUser.OkCancelQuestion(MultiLang.TranslateFormat("Linking {0} will unlink the asset from MTAP #{1} and link it to MTAP #{2}. Continue?", asset.AssetName, asset.MtapId, mtap.MtapId), MultiLang.Translate("Link MTAP")) = AskUser.QuestionResponse.OkButton Then
                    Return True
                End If
                Return False
            End If
            If mtap.isLinked() Then
                If AskUser.OkCancelQuestion(MultiLang.TranslateFormat("Linking to {0} will remove MTAP #{1} from asset {2}. Continue?", asset.AssetName, mtap.MtapId, mtap.LinkedName), MultiLang.Translate("Link MTAP")) = AskUser.QuestionResponse.OkButton Then
                    Return True
                End If
                Return False
            End If
            Return True
        End Function

        Public Function isMtapConnected() As Boolean
            ' An id of zero or below means no MTAP was read.
            If _mtap.MtapId > 0 Then
                Return True
            End If
            Return False
        End Function

        Public ReadOnly Property Mtap As Mtap
            Get
                Return _mtap
            End Get
        End Property

        Public ReadOnly Property CurrentSelectedAsset As AssetMtap
            Get
                Return _asset
            End Get
        End Property

    End Class

End Namespace
