' Looks up fault-zone descriptions and recommendations for one asset, and opens raw-data or
' test-history views for a selected chart point. FaultZoneTagLoader turns a data row, which may
' hold a nested row in its Tag column, into a FaultZoneTag. That tag is either attached to a chart
' DataPoint or returned to the caller. FaultZoneMessageHandler copies the tag's fields into the
' selection objects that the AssetManager component or a supplied test history controller expects.
' The handler's constructor fetches the asset's fault-zone message once, and all three Display
' functions search that stored result.
Imports System.Windows.Forms.DataVisualization.Charting
Imports belmemex.Util
Namespace belmemex.diagnostic
    Public Class FaultZoneMessageHandler


        ''' <summary>
        ''' Untyped, so every member access on it is late-bound. After construction it holds the
        ''' asset-specific object returned by getFaultZoneMessage, not the ProcessLayer's own
        ''' instance. The Display functions read its MlocBaseType, FaultZone and Recommendation
        ''' collections.
        ''' </summary>
        Private _faultZoneMessage
        Private _refObjects As ReferenceObjects
        ''' <summary>
        ''' Taken from the reference objects and used in the constructor to build the reference
        ''' object handed to the fault-zone message.
        ''' </summary>
        Private _UI
        Sub New(ByVal ref_objects As ReferenceObjects, ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal asset_type_id As String)
            _refObjects = ref_objects
            _UI = ref_objects.UI
            ' The ProcessLayer's FaultZoneMessage gets its reference objects before
            ' getFaultZoneMessage is called on it, and the returned object then replaces the
            ' field, so the setup call must stay ahead of the query.
            _faultZoneMessage = _UI.getComponentRef("ProcessLayer").FaultZoneMessage
            _faultZoneMessage.setRefObjects(ReferenceObjects.CreateReferenceObject(_UI))

            _faultZoneMessage = _faultZoneMessage.getFaultZoneMessage(asset_org_site, asset_uuid, asset_type_id)
        End Sub

        ''' <summary>
        ''' In normal mode the AssetManager shows the raw data itself. In simplified mode the
        ''' selection is first registered with the AssetManager and then the supplied controller is
        ''' asked to view the data, so a controller must be passed in that mode. Any exception on
        ''' either path, including a missing controller, ends in the same "Raw Data not available"
        ''' box instead of propagating.
        ''' </summary>
        Sub showTestSelectionRawData(ByVal faultzone_tag As FaultZoneTag, Optional ByVal is_simplified_mode As Boolean = False, Optional ByVal test_history_controller_obj As Object = Nothing)
            Try
                Dim asset_manager = _refObjects.GetComponentRef("AssetManager")
                ' The tech class component is found by the tag's tech class id, and its
                ' configuration is loaded before it is asked for the data method name for this
                ' test type.
                Dim techclass = _refObjects.GetComponentRef(faultzone_tag.BelmemexTechClassId)


                techclass.loadConfigEmaxXml()
                Dim test_history_active_selection As New methodInterfaceObjects.TestHistoryActiveSelection

                test_history_active_selection.AssetOrgSite = faultzone_tag.AssetOrgSite
                test_history_active_selection.AssetUUID = faultzone_tag.AssetUUID
                test_history_active_selection.as_db_site = faultzone_tag.AsDbSite
                test_history_active_selection.as_db_id = faultzone_tag.AsDbId
                test_history_active_selection.as_Type_Code = faultzone_tag.AsTypeCode
                test_history_active_selection.date_time = faultzone_tag.MaxOfGmtEvent
                test_history_active_selection.belmemex_as_sect_id = faultzone_tag.BelmemexAsSectId
                test_history_active_selection.belmemex_as_sect_name = faultzone_tag.BelmemexAsSectName
                test_history_active_selection.belmemex_class_name = faultzone_tag.BelmemexClassName
                test_history_active_selection.test_name = faultzone_tag.TestName
                test_history_active_selection.test_type_id = faultzone_tag.TestTypeId
                test_history_active_selection.techTypeId = faultzone_tag.BelmemexTechClassId
                test_history_active_selection.dataMethodCall = techclass.getMethodName("Data", faultzone_tag.TestTypeId)

                If Not is_simplified_mode = True Then


                    asset_manager.methodinterface("showTestRawData", test_history_active_selection)
                Else
                    ' These args carry only site, UUID, section, test type, tech class and event
                    ' time; the other tag fields reach the AssetManager through the active
                    ' selection.
                    Dim TestDataIdentifierArgs As New ZenroLin.TestDataIdentifierArgs
                    Dim SelectionIdentifier As New ZenroLin.SelectionIdentifier
                    SelectionIdentifier.AssetOrgSite = faultzone_tag.AssetOrgSite
                    SelectionIdentifier.AssetUUID = faultzone_tag.AssetUUID
                    TestDataIdentifierArgs.Selection = SelectionIdentifier
                    TestDataIdentifierArgs.SectionType = faultzone_tag.BelmemexAsSectId
                    TestDataIdentifierArgs.TestType = faultzone_tag.TestTypeId
                    TestDataIdentifierArgs.TechClass = faultzone_tag.BelmemexTechClassId
                    TestDataIdentifierArgs.TestDate = faultzone_tag.MaxOfGmtEvent
                    ' The AssetManager receives the full selection, including dataMethodCall,
                    ' before the controller is asked to view the narrower identifier args.
                    asset_manager.methodinterface("setTestHistoryActiveSelection", test_history_active_selection)
                    Call test_history_controller_obj.RequestToViewTestData(TestDataIdentifierArgs)
                End If


            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("Raw Data not available"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub
        ''' <summary>
        ''' Uses the same two-mode split as the raw data view: the AssetManager interface in normal
        ''' mode, the supplied controller in simplified mode. Failures show a single information
        ''' box.
        ''' </summary>
        Sub showTestSelectionTestHistory(ByVal faultzone_tag As FaultZoneTag, Optional ByVal is_simplified_mode As Boolean = False, Optional ByVal test_history_controller_obj As Object = Nothing)
            Try
                Dim asset_manager = _refObjects.GetComponentRef("AssetManager")

                ' VB string comparison treats Nothing as an empty string. A tag built from a row
                ' without a Tag (AssetOrgSite Nothing) and a tag with an empty site both get the
                ' "No Test History data available" box.
                If faultzone_tag.AssetOrgSite <> Nothing Then


                    ' Unlike the raw data selection, no event time or data method name is set
                    ' here, but AssetName is included.
                    Dim testHistoryActiveSelection As New methodInterfaceObjects.showTestHistoryByTestTypeAndSectionInterface
                    testHistoryActiveSelection.AssetOrgSite = faultzone_tag.AssetOrgSite
                    testHistoryActiveSelection.as_db_site = faultzone_tag.AsDbSite
                    testHistoryActiveSelection.as_db_id = faultzone_tag.AsDbId
                    testHistoryActiveSelection.as_Type_Code = faultzone_tag.AsTypeCode
                    testHistoryActiveSelection.AssetName = faultzone_tag.AssetName
                    testHistoryActiveSelection.techTypeId = faultzone_tag.BelmemexTechClassId
                    testHistoryActiveSelection.test_type_id = faultzone_tag.TestTypeId
                    testHistoryActiveSelection.belmemex_as_sect_id = faultzone_tag.BelmemexAsSectId
                    testHistoryActiveSelection.AssetUUID = faultzone_tag.AssetUUID

                    If Not is_simplified_mode = True Then
                        asset_manager.methodinterface("showTestHistoryByTestTypeAndSectionInterface", testHistoryActiveSelection)
                    Else
                        test_history_controller_obj.DisplayTestHistoryByTestTypeAndSection(testHistoryActiveSelection)
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("No Test History data available"), MultiLang.Translate("Test History"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(MultiLang.Translate("An issue occurred while trying to load the Test History"), MultiLang.Translate("Component Selected"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub
        ''' <summary>
        ''' Assigns consecutive positions 0 to 14, starting with the base type id and the test
        ''' value, followed by the asset, test and section fields.
        ''' </summary>
        Enum testHistoryAndRawData
            belmemexMLocBasetTypeId = 0
            testValue = 1

            assetOrgSite = 2
            assetId = 3
            asDbSite = 4
            asDbId = 5
            asTypeCode = 6
            assetName = 7
            belmemexTechClassId = 8
            testTypeId = 9
            belmemexAsSectId = 10
            belmemexAsSectName = 11
            belmemexClassName = 12
            testName = 13
            maxOfGmt = 14

        End Enum

        ''' <summary>
        ''' Linear search over the stored MlocBaseType entries; the first entry whose id equals the
        ''' argument wins. The result has three strings: the translated "Description" heading, the
        ''' type name and the description. An unknown id gives the heading plus two empty strings.
        ''' On an exception the message is shown and the function returns Nothing, so callers must
        ''' handle both outcomes.
        ''' </summary>
        Function DisplayMlocDescription(ByVal belmemex_mloc_base_type_id As String) As List(Of String)
            Dim belmemexMlocTypeName = ""
            Dim mLocDescription = ""
            Try

                Dim descriptionList As New List(Of String)
                For Each mloc_type In _faultZoneMessage.MlocBaseType
                    If mloc_type.belmemexMlocBaseTypeId = belmemex_mloc_base_type_id Then
                        belmemexMlocTypeName = mloc_type.belmemexMlocTypeName
                        mLocDescription = mloc_type.Description
                        Exit For
                    End If
                Next
                descriptionList.Add(MultiLang.Translate("Description"))
                descriptionList.Add(belmemexMlocTypeName)
                descriptionList.Add(mLocDescription)

                Return descriptionList
            Catch ex As Exception

                MessageBox.Show(ex.Message, MultiLang.Translate("Error Showing FaultZone Description"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Function

        ''' <summary>
        ''' Same three-string shape, keyed by FaultZoneId. For example, an id with no matching zone
        ''' returns the translated heading followed by "" and "". An exception shows a box and
        ''' returns Nothing.
        ''' </summary>
        Function DisplayFZDescription(ByVal faultzone_id As String) As List(Of String)
            Dim faultZoneName = ""
            Dim faultZoneDescription = ""
            Try

                Dim descriptionList As New List(Of String)
                For Each faultZone In _faultZoneMessage.FaultZone
                    If faultZone.FaultZoneId = faultzone_id Then
                        faultZoneName = faultZone.Name
                        faultZoneDescription = faultZone.Description
                        Exit For
                    End If
                Next
                descriptionList.Add(MultiLang.Translate("Description"))
                descriptionList.Add(faultZoneName)
                descriptionList.Add(faultZoneDescription)

                Return descriptionList
            Catch ex As Exception
                MessageBox.Show(ex.Message, MultiLang.Translate("Error Showing FaultZone Description"), MessageBoxButtons.OK, MessageBoxIcon.Hand)

            End Try
        End Function

        ''' <summary>
        ''' A recommendation is picked only when both severity rank and fault zone id match; the
        ''' zone name comes from a separate pass over FaultZone. A known zone with no recommendation
        ''' at that rank yields heading, zone name and "". An unknown zone yields the heading and
        ''' two empty strings.
        ''' </summary>
        Function DisplayFZRecommendation(ByVal faultzone_id As String, ByVal severity_rank As String) As List(Of String)
            Dim faultZoneName = ""
            Dim faultZoneRecommendation = ""
            Try

                Dim descriptionList As New List(Of String)
                For Each recommendation In _faultZoneMessage.Recommendation
                    ' And evaluates both comparisons for each entry; Exit For keeps the first
                    ' match, so later entries with the same rank and zone are ignored.
                    If recommendation.SeverityRank = severity_rank And recommendation.FaultZoneId = faultzone_id Then
                        faultZoneRecommendation = recommendation.Recommendation
                        Exit For
                    End If
                Next
                For Each faultZone In _faultZoneMessage.FaultZone
                    If faultZone.FaultZoneId = faultzone_id Then
                        faultZoneName = faultZone.Name
                        Exit For
                    End If
                Next
                descriptionList.Add(MultiLang.Translate("Recommendation"))
                descriptionList.Add(faultZoneName)
                descriptionList.Add(faultZoneRecommendation)

                Return descriptionList
            Catch ex As Exception

                MessageBox.Show(ex.Message, MultiLang.Translate("Error Showing FaultZone Recommendation"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Function
    End Class
    ''' <summary>
    ''' This is carried on a chart point's Tag. Apart from Value and BelmemexMlocBaseTypeId, every
    ''' field stays Nothing when the source row has no Tag.
    ''' </summary>
    Public Class FaultZoneTag
        Public AssetOrgSite As String
        Public AsDbSite As String
        Public AsDbId As String
        Public AsTypeCode As String
        Public AssetName As String
        Public BelmemexTechClassId As String
        Public TestTypeId As String

        Public BelmemexAsSectId As String
        Public BelmemexAsSectName As String
        Public BelmemexClassName As String
        Public TestName As String

        ''' <summary>
        ''' Kept as text and passed unchanged as date_time and TestDate of the selection objects.
        ''' </summary>
        Public MaxOfGmtEvent As String
        ''' <summary>
        ''' Holds text already formatted to two decimals by the loader, not the raw number.
        ''' </summary>
        Public Value As String
        Public BelmemexMlocBaseTypeId As String
        ''' <summary>
        ''' Read from the outer row rather than the nested Tag row, but only filled when a Tag row
        ''' is present.
        ''' </summary>
        Public TestTypeLabel As String
        Public AssetUUID As String
    End Class
    ''' <summary>
    ''' Both overloads build the same tag from the same columns: one stores it on a chart point, the
    ''' other returns it. A column change must be made in both.
    ''' </summary>
    Public Class FaultZoneTagLoader
        Sub loadFaultzoneTag(ByVal chartPoint As DataPoint, ByVal dr As DataRow)
            Dim fzt As New FaultZoneTag
            Dim fztList As New List(Of String)

            ' Val reads the leading number from the value's text, so 3.14159 becomes "3.14", "7.5
            ' kV" becomes "7.50" and non-numeric text becomes "0.00".
            fzt.Value = Format(Val(dr("Value")), "0.00")

            ' Set before the Tag check, so a row without test context still carries the base type
            ' id.
            fzt.BelmemexMlocBaseTypeId = dr("belmemex_mloc_base_type_id")

            ' The Tag column holds a nested DataRow. DBNull means no test context, which leaves
            ' these fields Nothing.
            If IsDBNull(dr("Tag")) = False Then
                Dim dr1 As DataRow = dr("Tag")
                fzt.AssetOrgSite = dr1("Asset_Org_Site")
                ' Only this column goes through ToString, so a non-string UUID such as a Guid is
                ' accepted, and DBNull becomes an empty string. The other columns are converted
                ' implicitly and must hold values convertible to String.
                fzt.AssetUUID = dr1("Asset_UUID").ToString()
                fzt.AsDbSite = dr1("as_db_site")
                fzt.AsDbId = dr1("as_db_id")
                fzt.AsTypeCode = dr1("as_type_code")
                fzt.AssetName = dr1("Asset_Name")
                fzt.BelmemexTechClassId = dr1("belmemex_tech_class_id")
                fzt.TestTypeId = dr1("test_type_id")
                fzt.BelmemexAsSectId = dr1("belmemex_as_sect_id")
                fzt.BelmemexAsSectName = dr1("belmemex_as_sect_name")
                fzt.BelmemexClassName = dr1("belmemex_class_name")
                fzt.TestName = dr1("test_name")
                fzt.MaxOfGmtEvent = dr1("MaxOfgmt_event")
                fzt.TestTypeLabel = dr("TestTypeLabel")
            End If

            ' Overwrites whatever the point's Tag held before.
            chartPoint.Tag = fzt
        End Sub
        ''' <summary>
        ''' Same mapping as the overload above, for callers that hold no chart point.
        ''' </summary>
        Function loadFaultzoneTag(ByVal dr As DataRow) As FaultZoneTag
            Dim fzt As New FaultZoneTag
            Dim fztList As New List(Of String)

            fzt.Value = Format(Val(dr("Value")), "0.00")

            fzt.BelmemexMlocBaseTypeId = dr("belmemex_mloc_base_type_id")

            If IsDBNull(dr("Tag")) = False Then
                Dim dr1 As DataRow = dr("Tag")
                fzt.AssetOrgSite = dr1("Asset_Org_Site")
                fzt.AssetUUID = dr1("Asset_UUID").ToString()
                fzt.AsDbSite = dr1("as_db_site")
                fzt.AsDbId = dr1("as_db_id")
                fzt.AsTypeCode = dr1("as_type_code")
                fzt.AssetName = dr1("Asset_Name")
                fzt.BelmemexTechClassId = dr1("belmemex_tech_class_id")
                fzt.TestTypeId = dr1("test_type_id")
                fzt.BelmemexAsSectId = dr1("belmemex_as_sect_id")
                fzt.BelmemexAsSectName = dr1("belmemex_as_sect_name")
                fzt.BelmemexClassName = dr1("belmemex_class_name")
                fzt.TestName = dr1("test_name")
                fzt.MaxOfGmtEvent = dr1("MaxOfgmt_event")
                fzt.TestTypeLabel = dr("TestTypeLabel")
            End If

            Return fzt
        End Function
    End Class
End Namespace
