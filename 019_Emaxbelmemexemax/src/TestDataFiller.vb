' Copies test values held in a clsCommon into a DataSet template, changing its rows in place.
' FillGMTEvent stamps the test time on every row of each table that has a gmt_event column, and
' the data quality code on every meas_event row. FillTestEventData fills the single test event
' header row and can take serial and tester values from a hardware object. Both methods pass any
' error on to the caller.
Imports ZenroLin.belmemex.emax.ActiveTestData

Public Class TestDataFiller

    Public Shared Sub FillGMTEvent(ByRef TestDataTemplate As DataSet, _
                                   ByVal ATDCommonData As clsCommon)
        Try
            Dim c As DataRow
            For Each tbl As DataTable In TestDataTemplate.Tables
                ' Tables without this column are skipped, so templates of any shape pass through
                ' this loop.
                If tbl.Columns.Contains("gmt_event") Then
                    For Each c In tbl.Rows
                        c("gmt_event") = ATDCommonData.m_GMTTestDateTime
                    Next
                End If
            Next

            ' Unlike the loop above, meas_event is looked up by name with no check, so a template
            ' without that table fails here.
            For Each c In TestDataTemplate.Tables("meas_event").Rows
                c("dqual_type_code") = ATDCommonData.m_TestDataQuality
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only row 0 of belmemex_test_event is filled, so that table must exist with at least one
    ''' row.
    ''' </summary>
    Public Shared Sub FillTestEventData(ByRef TestDataTemplate As DataSet, _
                                        ByVal ATDCommonData As clsCommon, _
                                        Optional ByVal hardwareData As Object = Nothing)
        Try
            'Fill test event data
            'test event required fields
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("asset_org_site") = ATDCommonData.m_AssetOrgSite
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("asset_UUID") = ATDCommonData.m_AssetUUID
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("gmt_event") = ATDCommonData.m_GMTTestDateTime
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("belmemex_as_sect_id") = ATDCommonData.m_BelmemexAssetSectionId
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("test_type_id") = ATDCommonData.m_TestTypeId
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("belmemex_tech_class_id") = ATDCommonData.m_BelmemexTechClassId
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("belmemex_tech_name") = ATDCommonData.m_BelmemexTechClassName
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("Test_Loc_Item_ID") = ATDCommonData.m_testLocItemID
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("baseline") = ATDCommonData.m_isBaseline
            TestDataTemplate.Tables("belmemex_test_event").Rows(0)("user_initials") = "System"
            ' An empty or "0" id leaves mtap_id at whatever value the template already holds.
            If ATDCommonData.m_MTapID <> "" And ATDCommonData.m_MTapID <> "0" Then TestDataTemplate.Tables("belmemex_test_event").Rows(0)("mtap_id") = ATDCommonData.m_MTapID

            ' With no hardware object, both columns get the placeholders "0" and 0.
            If hardwareData Is Nothing Then
                TestDataTemplate.Tables("belmemex_test_event").Rows(0)("serial_number") = "0"
                TestDataTemplate.Tables("belmemex_test_event").Rows(0)("tester_id") = 0
            Else
                ' hardwareData is typed Object, so SerialID and ZNumber are resolved at run time.
                ' A "0" or 0 skips the write and keeps the template's value; for example, ZNumber
                ' 0 leaves tester_id untouched.
                If hardwareData.SerialID <> "0" Then TestDataTemplate.Tables("belmemex_test_event").Rows(0)("serial_number") = hardwareData.SerialID
                If hardwareData.ZNumber <> 0 Then TestDataTemplate.Tables("belmemex_test_event").Rows(0)("tester_id") = hardwareData.ZNumber
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
