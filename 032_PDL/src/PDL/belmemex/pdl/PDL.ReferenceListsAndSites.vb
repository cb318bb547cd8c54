' Fetches reference and lookup data for the PDL class as DataSets: BelmeMex groups, logon agents
' and sites, sections, technology summaries and test types, plus segments, enterprises, sites,
' site types, site databases and the database server time. Each method builds two parallel string
' arrays. One holds parameter names, headed by sConnectToken. The other holds matching values,
' headed by the SQL authentication connection string from _connectToken. The list methods pass
' both arrays, with a request name, to getList, processGetObjectRequest or getTableData. Boolean
' flags go through convertCountOnly before they are sent. Most methods rethrow failures, while a
' few report them through Debug.DisplayError and return Nothing. The two server-time methods build
' and send their request XML themselves, choosing SOAP or the direct _PDS call from
' _connectToken.isWebServices.
Imports System.Xml
Imports belmemex.util

Namespace PDL.belmemex.pdl
Partial Public Class PDL
    Implements System.ICloneable

    ''' <summary>
    ''' Get the list of BelmeMex Groups
    ''' </summary>
    ''' <param name="belmemex_agent_group_id">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexGroupList(Optional ByVal belmemex_agent_group_id As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' ds starts as Nothing, so a failed getList call leaves Nothing to be returned after the
      ' error has been reported.
      Dim ds As DataSet = Nothing
      ' Names and values are matched by position: entry i of parm_names labels entry i of
      ' parm_values, so a new parameter must be added at the same index in both arrays. In this
      ' file sConnectToken is always the first entry.
      Dim parm_names As String() = {"sConnectToken", "belmemex_agent_group_id", "count_only"}
      ' The connection string is read from _connectToken at call time. An empty
      ' belmemex_agent_group_id, the default, is sent unchanged, and count_only is turned into its
      ' string form by convertCountOnly.
      Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                     belmemex_agent_group_id,
                                     convertCountOnly(count_only)}
      ' Failures here are not rethrown, so callers must check the result for Nothing.
      Try
         ' The request name picks the query, and row_count is forwarded to getList unchanged by
         ' this method.
         ds = getList("getBelmeMexGroupList", parm_names, parm_values, row_count)
      Catch ex As Exception
         ' The error is shown with a fixed tag that marks this method in the output. Execution
         ' then falls through, and the Nothing still held in ds is returned.
         Call Debug.DisplayError(ex, "Error pdo 6483")
      End Try
      ' This is either the DataSet from getList or Nothing after an error.
      Return ds
   End Function

    ''' <summary>
    ''' Get the list of BelmeMex Groups by BelmeMex Agent
    ''' </summary>
    ''' <param name="belmemex_agent_uuid">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexGroupListByBelmeMexAgent(ByVal belmemex_agent_uuid As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      Dim ds As DataSet = Nothing
      ' The layout matches getBelmeMexGroupList, but the filter is the agent UUID, which the
      ' signature requires and gives no default.
      Dim parm_names As String() = {"sConnectToken", "belmemex_agent_uuid", "count_only"}
      Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                     belmemex_agent_uuid,
                                     convertCountOnly(count_only)}
      ' As in getBelmeMexGroupList, an exception is reported instead of thrown, so this method
      ' returns Nothing on failure.
      Try
         ds = getList("getBelmeMexGroupListByBelmeMexAgent", parm_names, parm_values, row_count)
      Catch ex As Exception
         ' The tag differs from the one in getBelmeMexGroupList, so the two failures can be told
         ' apart in the output.
         Call Debug.DisplayError(ex, "Error pdo 6502")
      End Try
      Return ds
   End Function

    ''' <summary>
    ''' Get the BelmeMex Agent by local account name
    ''' </summary>
    ''' <param name="agent_name">filter</param>
    ''' <param name="lc_password">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexLogonAgent(ByVal agent_name As String,
                           ByVal lc_password As String, Optional ByRef row_count As String = "") As DataSet
      ' Unlike the group lists, failures here reach the caller: the Catch only rethrows, so no
      ' Nothing result is produced on error.
      Try
         ' The agent name is labelled "name", not "agent_name". The entries in parm_names, not the
         ' VB argument names, label the values in the request.
         Dim parm_names As String() = {"sConnectToken", "name", "lc_password"}
         ' The password is passed through as given, with no conversion, in the same slot order as
         ' its name.
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        agent_name,
                                        lc_password}
         ' No count_only flag is sent for this request, but row_count is still forwarded to
         ' getList.
         Return getList("getBelmeMexLogonAgent", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

   ''' <summary>
   ''' Looks up sites for an enterprise, logon and password. It returns the DataSet after
   ''' translation by MultiLang, or Nothing when the result is not a valid dataset or the request
   ''' fails.
   ''' </summary>
   Public Function getBelmeMexLogonSiteList(ByVal enterprise_id As String,
                               ByVal logon As String,
                               ByVal password As String,
                               Optional ByVal agent_login_method As String = "0",
                               Optional ByVal count_only As Boolean = False,
                               Optional ByRef row_count As String = "", Optional ByVal agent_type_code As String = "") As DataSet
      ' This New DataSet is replaced by the request result before anything is returned.
      Dim ds As DataSet = New DataSet
      ' agent_login_method defaults to "0" and is sent as the string it arrives as. Only
      ' count_only goes through convertCountOnly.
      Dim parm_names As String() = {"sConnectToken",
                                    "enterprise_id",
                                    "logon",
                                    "password",
                                    "agent_login_method",
                                    "count_only"}
      Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                     enterprise_id,
                                     logon,
                                     password,
                                     agent_login_method,
                                     convertCountOnly(count_only)}
      Try
         ' This request goes through processGetObjectRequest instead of getList, with an extra
         ' trailing argument of Nothing after row_count.
         ds = processGetObjectRequest("getBelmeMexLogonSiteList", parm_names, parm_values, row_count, Nothing)
         ' General.isValidDataset decides what counts as a usable result. Anything else reaches
         ' the caller as Nothing, not as an empty DataSet.
         If General.isValidDataset(ds) Then
            ' Only a valid result is passed to MultiLang.TranslateDataset, and its return value,
            ' not ds, is what the caller gets.
            Return MultiLang.TranslateDataset(ds)
         Else
            Return Nothing
         End If
      Catch ex As Exception
         ' The failure is reported and swallowed. The caller sees the same Nothing as for an
         ' invalid result, so the return value cannot tell the two cases apart.
         Call Debug.DisplayError(ex, "Error pdo 6706")
         Return Nothing
      End Try
   End Function

    ''' <summary>
    ''' Get BelmeMex reference data specific to the selected NP list ID.
    ''' </summary>
    ''' <param name="belmemex_np_value_id">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexReferenceDataList(ByVal belmemex_np_value_id As Integer, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' The same pattern as the other rethrowing list methods applies: build the arrays, call
      ' getList and let any exception reach the caller.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "np_list_id",
                                       "count_only"}
         ' belmemex_np_value_id is an Integer, so CStr turns it into text to fit the String array;
         ' for example 42 is sent as "42". It is labelled np_list_id in the request.
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        CStr(belmemex_np_value_id),
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexReferenceDataList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get the list of BelmeMex Sections by Asset UUID.
    ''' </summary>
    ''' <param name="asset_org_site">filter(optional)</param>
    ''' <param name="asset_UUID">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexSectionsByAssetList(ByVal asset_org_site As String, ByVal asset_UUID As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' The parameter slots match getBelmeMexTestTypesByAssetList: an asset_org_site slot and a
      ' slot for the asset's UUID.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "asset_org_site",
                                       "UUID",
                                       "count_only"}
         ' The asset UUID is sent under the parameter name "UUID", the same label the tech-summary
         ' and site lookups use.
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        "",
                                        asset_UUID,
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexSectionsByAssetList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get the list of BelmeMex Sections by Type.
    ''' </summary>
    ''' <param name="as_db_site">filter(optional)</param>
    ''' <param name="as_db_id">filter(optional)</param>
    ''' <param name="as_type_code">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexSectionsByAsTypeList(ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' This overload identifies the type by site, database id and type code. The other overload
      ' with the same name takes a single belmemex_as_type_id.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "as_db_site",
                                       "as_db_id",
                                       "as_type_code",
                                       "count_only"}
         ' The three type keys go in the order site, id, code to match parm_names, and count_only
         ' comes last, as in the other list methods.
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        as_db_site,
                                        as_db_id,
                                        as_type_code,
                                        convertCountOnly(count_only)}
         ' Both overloads of getBelmeMexSectionsByAsTypeList send this same request name. Only the
         ' parameter names differ: as_db_site, as_db_id and as_type_code here, and
         ' belmemex_as_type_id in the other.
         Return getList("getBelmeMexSectionsByAsTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get the list of BelmeMex Sections by Type.
    ''' </summary>
    ''' <param name="belmemex_as_type_id">filter(optional)</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexSectionsByAsTypeList(ByVal belmemex_as_type_id As String, Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      Try
         ' This overload sends three names and three values: the connection token, the type id and
         ' count_only.
         Dim parm_names As String() = {"sConnectToken",
                                       "belmemex_as_type_id",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        belmemex_as_type_id,
                                        convertCountOnly(count_only)}
         ' Same request name as the overload above, with belmemex_as_type_id as the only filter.
         Return getList("getBelmeMexSectionsByAsTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get summary technology data info for a given asset UUID.
    ''' </summary>
    ''' <param name="asset_UUID">filter</param>
    ''' <param name="is_all_tests">filter(optional)</param>
    ''' <param name="belmemex_as_sect_id">filter(optional)</param>
    ''' <param name="belmemex_tech_class_id">filter(optional)</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTechSummaryByAssetList(ByVal asset_UUID As String,
                                      Optional ByVal is_all_tests As Boolean = False,
                                      Optional ByVal belmemex_as_sect_id As String = "",
                                      Optional ByVal belmemex_tech_class_id As String = "",
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' is_all_tests also goes through convertCountOnly, so it reaches the request in the same
      ' string form as count_only.
      Try
         ' The optional filters default to empty strings and are still sent. Six names pair with
         ' the six values below.
         Dim parm_names As String() = {"sConnectToken", "UUID", "is_all_tests", "belmemex_as_sect_id", "belmemex_tech_class_id",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        asset_UUID, convertCountOnly(is_all_tests), belmemex_as_sect_id, belmemex_tech_class_id,
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexTechSummaryByAssetList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get the list of BelmeMex Technology Summary Data for a given asset type
    ''' </summary>
    ''' <param name="as_db_site">filter(optional)</param>
    ''' <param name="as_db_id">filter(optional)</param>
    ''' <param name="as_type_code">filter</param>
    ''' <param name="is_all_tests">filter(optional)</param>
    ''' <param name="belmemex_as_sect_id">filter(optional)</param>
    ''' <param name="belmemex_tech_id">filter(optional)</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTechSummaryByAssetTypeList(ByVal as_db_site As String,
                                      ByVal as_db_id As String,
                                      ByVal as_type_code As String,
                                      Optional ByVal is_all_tests As Boolean = False,
                                      Optional ByVal belmemex_as_sect_id As String = "",
                                      Optional ByVal belmemex_tech_id As String = "",
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' This has the same shape as getBelmeMexTechSummaryByAssetList, with the asset UUID replaced
      ' by the site, id and type code keys of an asset type.
      Try
         ' There are eight names for eight values. belmemex_tech_id here stands where the by-asset
         ' summary sends belmemex_tech_class_id.
         Dim parm_names As String() = {"sConnectToken", "as_db_site", "as_db_id", "as_type_code", "is_all_tests", "belmemex_as_sect_id", "belmemex_tech_id",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        as_db_site, as_db_id, as_type_code, convertCountOnly(is_all_tests), belmemex_as_sect_id, belmemex_tech_id,
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexTechSummaryByAssetTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get the list of BelmeMex Technology Summary Data for a given asset type
    ''' </summary>
    ''' <param name="belmemex_as_type_id">filter(optional)</param>
    ''' <param name="is_all_tests">filter(optional)</param>
    ''' <param name="belmemex_as_sect_id">filter(optional)</param>
    ''' <param name="belmemex_tech_id">filter(optional)</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTechSummaryByBelmeMexAssetType(ByVal belmemex_as_type_id As String,
                                      Optional ByVal is_all_tests As Boolean = False,
                                      Optional ByVal belmemex_as_sect_id As String = "",
                                      Optional ByVal belmemex_tech_id As String = "",
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' This sends the single belmemex_as_type_id key instead of the three site, id and code keys
      ' of getBelmeMexTechSummaryByAssetTypeList.
      Try
         ' Six names pair, in order, with the six values below, and is_all_tests is converted like
         ' count_only.
         Dim parm_names As String() = {"sConnectToken", "belmemex_as_type_id", "is_all_tests", "belmemex_as_sect_id", "belmemex_tech_id",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        belmemex_as_type_id, convertCountOnly(is_all_tests), belmemex_as_sect_id, belmemex_tech_id,
                                        convertCountOnly(count_only)}
         ' This sends getBelmeMexTechSummaryByAssetTypeList, the same request name used by that
         ' method. Only the parameter names set the two requests apart, so changing that name
         ' affects both methods.
         Return getList("getBelmeMexTechSummaryByAssetTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get a list of BelmeMex Test Types for the given Asset UUID.
    ''' </summary>
    ''' <param name="asset_org_site">filter(optional)</param>
    ''' <param name="asset_UUID">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTestTypesByAssetList(ByVal asset_org_site As String,
                                      ByVal asset_UUID As String,
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' The parameters mirror getBelmeMexSectionsByAssetList, and only the request name differs,
      ' so the two methods change together if the slot layout changes.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "asset_org_site",
                                       "UUID",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        "",
                                        asset_UUID,
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexTestTypesByAssetList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get a list of BelmeMex Test Types for the given Asset Type.
    ''' </summary>
    ''' <param name="as_db_site">filter(optional)</param>
    ''' <param name="as_db_id">filter(optional)</param>
    ''' <param name="as_type_code">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTestTypesByAssetTypeList(ByVal as_db_site As String,
                                      ByVal as_db_id As String,
                                      ByVal as_type_code As String,
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' This overload takes the site, id and type code keys.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "as_db_site",
                                       "as_db_id",
                                       "as_type_code",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        as_db_site,
                                        as_db_id,
                                        as_type_code,
                                        convertCountOnly(count_only)}
         ' Both overloads of getBelmeMexTestTypesByAssetTypeList send this request name and differ
         ' only in the parameter names they include.
         Return getList("getBelmeMexTestTypesByAssetTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get a list of BelmeMex Test Types for the given Asset Type.
    ''' </summary>
    ''' <param name="belmemex_as_type_id">filter(optional)</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTestTypesByAssetTypeList(ByVal belmemex_as_type_id As String,
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' This overload takes a single id, sending belmemex_as_type_id in place of the three type
      ' keys.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "belmemex_as_type_id",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        belmemex_as_type_id,
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexTestTypesByAssetTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Get a list of Test Types for the given BelmeMex Section ID.
    ''' </summary>
    ''' <param name="belmemex_as_sect_id">filter</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getBelmeMexTestTypesBySectionList(ByVal belmemex_as_sect_id As String,
                                      Optional ByVal count_only As Boolean = False,
                                      Optional ByRef row_count As String = "") As DataSet
      ' Test types are filtered by one section id, and the optional flags follow the same pattern
      ' as the other list methods.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "belmemex_as_sect_id",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        belmemex_as_sect_id,
                                        convertCountOnly(count_only)}
         Return getList("getBelmeMexTestTypesBySectionList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try
   End Function

    ''' <summary>
    ''' Lists the children and assets of a segment identified by site and UUID, with query_type sent
    ''' as a one-character string.
    ''' </summary>
    Public Function getSegmentChildAndAssetList(ByVal segment_site As String,
                                                ByVal segment_uuid As String,
                                                Optional ByVal query_type As Char = "B"c,
                                                Optional ByVal count_only As Boolean = False,
                                                Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "segment_site",
                                        "segment_uuid",
                                        "query_type",
                                        "count_only"}
          ' query_type defaults to "B"c, and CStr turns the Char into a one-character String such
          ' as "B" to fit the String array.
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                         segment_site,
                                         segment_uuid,
                                         CStr(query_type),
                                         convertCountOnly(count_only)}
          Return getList("getSegmentChildAndAssetList", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try

    End Function

    ''' <summary>
    ''' Lists the children of a segment. segment_uuid is optional, and an empty value is sent
    ''' unchanged.
    ''' </summary>
    Public Function getSegmentChildrenList(ByVal segment_site As String,
                                           Optional ByVal segment_uuid As String = "",
                                           Optional ByVal count_only As Boolean = False,
                                           Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "segment_site",
                                        "segment_uuid",
                                        "count_only"}
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                         segment_site,
                                         segment_uuid,
                                         convertCountOnly(count_only)}
          Return getList("getSegmentChildrenList", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try

    End Function

    ''' <summary>
    ''' Lists segment types. Every argument is optional, so a call with no arguments sends empty
    ''' strings for site, id and code and False for both flags.
    ''' </summary>
    Public Function getSegmentTypesList(Optional ByVal sg_db_site As String = "",
                                        Optional ByVal sg_db_id As String = "",
                                        Optional ByVal sg_type_code As String = "",
                                        Optional ByVal display_only As Boolean = False,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "sg_db_site",
                                        "sg_db_id",
                                        "sg_type_code",
                                        "display_only",
                                        "count_only"}
          ' display_only goes through convertCountOnly like count_only, giving both flags the same
          ' string form.
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                         sg_db_site,
                                         sg_db_id,
                                         sg_type_code,
                                         convertCountOnly(display_only),
                                         convertCountOnly(count_only)}
          Return getList("getSegmentTypesList", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try

    End Function

    ''' <summary>
    ''' Lists enterprises. An empty enterprise_id, the default, is sent unchanged.
    ''' </summary>
    Public Function getEnterpriseList(Optional ByVal enterprise_id As String = "",
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "enterprise_id",
                                        "count_only"}
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                         enterprise_id,
                                         convertCountOnly(count_only)}
          Return getList("getEnterpriseList", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try

    End Function

    ''' <summary>
    ''' Lists sites by site code, with active_only converted by convertCountOnly before it is sent.
    ''' </summary>
    Public Function getSitesList(Optional ByVal site_code As String = "",
                                        Optional ByVal active_only As Boolean = False,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "site_code",
                                        "active_only",
                                        "count_only"}
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                         site_code,
                                         convertCountOnly(active_only),
                                         convertCountOnly(count_only)}
          Return getList("getSitesList", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try

    End Function

    ''' <summary>
    ''' This takes the same parameters as getSitesList but sends a different request name,
    ''' getSitesListNoUUID, which selects its own query.
    ''' </summary>
    Public Function getSitesListNoUUID(Optional ByVal site_code As String = "",
                                        Optional ByVal active_only As Boolean = False,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "site_code",
                                        "active_only",
                                        "count_only"}
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        site_code,
                                        convertCountOnly(active_only),
                                        convertCountOnly(count_only)}
          Return getList("getSitesListNoUUID", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try
    End Function

    ''' <summary>
    ''' Looks up sites by UUID using the getSitesList request name. The request differs from
    ''' getSitesList only in sending "UUID" instead of "site_code", so renaming that request affects
    ''' both methods.
    ''' </summary>
    Public Function getSitesListByUUID(Optional ByVal site_UUID As String = "",
                                        Optional ByVal active_only As Boolean = False,
                                        Optional ByVal count_only As Boolean = False,
                                        Optional ByRef row_count As String = "") As DataSet
       Try
          Dim parm_names As String() = {"sConnectToken",
                                        "UUID",
                                        "active_only",
                                        "count_only"}
          Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        site_UUID,
                                        convertCountOnly(active_only),
                                        convertCountOnly(count_only)}
          Return getList("getSitesList", parm_names, parm_values, row_count)
       Catch ex As Exception
          Throw ex
       End Try
    End Function


   ''' <summary>
   ''' Fetches the data of a named table through getTableData instead of getList, with an optional
   ''' where filter and optional translation.
   ''' </summary>
   Public Function getTableDataList(ByVal table_name As String, Optional ByVal translate_results As Boolean = True, Optional ByVal where_filter As String = "") As DataSet
      Try
         ' The table name and where_filter text are sent as values under sTablesName and
         ' whereFilter. This request has no count_only or row_count.
         Dim parm_names As String() = {"sConnectToken", "sTablesName", "whereFilter"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(), table_name, where_filter}
         ' getTableData gets an empty string and Nothing where other calls pass row_count and an
         ' extra argument, followed by translate_results, which defaults to True.
         Return getTableData("getTableDataList", parm_names, parm_values, "", Nothing, translate_results)
      Catch ex As Exception
         Throw ex
      End Try

   End Function
   ''' <summary>
   ''' Get the list of possible site types in the database.
   ''' </summary>
   Public Function getSiteTypeList(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' Only the connection string and count_only are sent, because site types take no filter.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        convertCountOnly(count_only)}
         Return getList("getSiteTypeList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try

   End Function

    ''' <summary>
    ''' Get the list of possible site databases in the database.
    ''' </summary>
    ''' <param name="site_code">filter(optional)</param>
    ''' <param name="count_only">filter</param>
    ''' <param name="row_count">filter</param>
   Public Function getSiteDatabaseList(Optional ByVal site_code As String = "", Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' site_code is an optional filter, and its empty default is sent unchanged.
      Try
         Dim parm_names As String() = {"sConnectToken",
                                       "site_code",
                                       "count_only"}
         Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                        site_code,
                                        convertCountOnly(count_only)}
         Return getList("getSiteDatabaseList", parm_names, parm_values, row_count)
      Catch ex As Exception
         Throw ex
      End Try

   End Function

    ''' <summary>
    ''' Get the server date and time.
    ''' </summary>
   Public Function getDBServerTime(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As DataSet
      ' Unlike the list methods, this method builds and sends its own request XML and reshapes the
      ' result. count_only is sent, but row_count is never assigned here.
      Dim parm_names As String() = {"sConnectToken",
                                 "count_only"}
      Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
                                     convertCountOnly(count_only)}
      Try
         ' The request XML is built under belmemex_interface with the name getDBServerTime.
         ' getDBServerTimeAsString sends the same request.
         Dim x As XmlDocument = buildInterfaceReqXML("belmemex_interface", "getDBServerTime", parm_names, parm_values)
         Dim sReturn As String
         ' _connectToken.isWebServices picks the transport: a SOAP call through _ISOAP with the
         ' request name and connection string, or a direct call to _PDS.getDBServerTime with the
         ' same XML. Both paths yield XML whose InnerXml string is handled the same way below.
         If _connectToken.isWebServices Then
            sReturn = _ISOAP.runSoapInterface("getDBServerTime", x, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
         Else
            sReturn = CStr(_PDS.getDBServerTime(x).InnerXml)
         End If
         ' The returned string is checked before parsing. If checkForWebServicesReturnValues
         ' throws, the Catch below returns Nothing.
         Call checkForWebServicesReturnValues(sReturn)
         Dim retds = New DataSet
         ' buildReturnDataset turns the XML string into a DataSet whose first table holds the
         ' time.
         retds = buildReturnDataset(sReturn)
         Dim str As String
         ' now_datetime is read from the first row of the first table, so a result with no table
         ' or no row raises an exception here and the Catch turns it into Nothing. The text is
         ' reformatted by General.convertTestDateTimeStandardFormat with 0 as its second argument.
         str = General.convertTestDateTimeStandardFormat(CStr(retds.Tables(0).Rows(0).Item("now_datetime")), 0)
         ' The formatted string goes into a new column instead of overwriting the old one.
         ' Columns.Add with only a name creates a String column, so it can hold the text whatever
         ' type the original now_datetime column had.
         retds.Tables(0).Columns.Add("now_datetime_tmp")
         ' The original column is removed only after its value was read into str. The new column
         ' then takes its name, so callers still read now_datetime.
         retds.Tables(0).Columns.Remove("now_datetime")
         retds.Tables(0).Columns.Item("now_datetime_tmp").ColumnName = "now_datetime"
         ' Only row 0 is written, so if the table held more rows, the others would have no value
         ' in the new column.
         retds.Tables(0).Rows(0).Item("now_datetime") = str
         Return retds
      Catch ex As Exception
			' Any failure in building, sending or reshaping yields Nothing, with no error report.
			Return Nothing
		End Try
	End Function
	''' <summary>
	''' Get the server date and time.
	''' </summary>
	Public Function getDBServerTimeAsString(Optional ByVal count_only As Boolean = False, Optional ByRef row_count As String = "") As String
		' Sends the same request as getDBServerTime but returns only the formatted now_datetime
		' text instead of a DataSet.
		Dim parm_names As String() = {"sConnectToken",
								 "count_only"}
		Dim parm_values As String() = {_connectToken.GetSqlAuthenticationConnectionString(),
									   convertCountOnly(count_only)}
		Try
			Dim x As XmlDocument = buildInterfaceReqXML("belmemex_interface", "getDBServerTime", parm_names, parm_values)
			Dim sReturn As String
			' The transport is chosen the same way as in getDBServerTime: SOAP through _ISOAP when
			' isWebServices is set, otherwise the direct _PDS call.
			If _connectToken.isWebServices Then
				sReturn = _ISOAP.runSoapInterface("getDBServerTime", x, "", _connectToken.GetSqlAuthenticationConnectionString()).InnerXml
			Else
				sReturn = CStr(_PDS.getDBServerTime(x).InnerXml)
			End If
			' As in getDBServerTime, the raw string is checked first, and a failure there ends in
			' the Catch.
			Call checkForWebServicesReturnValues(sReturn)
            Dim retds = New DataSet
			retds = buildReturnDataset(sReturn)
			Dim str As String
			' The value is read and formatted as in getDBServerTime, but the DataSet is left
			' unchanged and only the string is returned.
			str = General.convertTestDateTimeStandardFormat(CStr(retds.Tables(0).Rows(0).Item("now_datetime")), 0)
			Return str
		Catch ex As Exception
			' On any failure the result is Nothing, not an empty string, so callers must test for
			' Nothing before using it.
			Return Nothing
		End Try
	End Function

End Class
End Namespace
