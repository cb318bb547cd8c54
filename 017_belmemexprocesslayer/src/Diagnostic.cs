/*
 * Fetches the fault-zone diagnosis for one asset, either from a web API or by running a
 * calculation component locally and mapping the DataSet it fills into a FaultZone object. Callers
 * first supply the late-bound process, UI and report objects through setRefObjects or the
 * individual setters. getFaultZone then asks the process object whether it runs over web services.
 * The web branch deserializes the JSON reply directly. The local branch takes the CalcFaultZone
 * component from the UI, has it fill a DataSet, and copies the AssetInfo, Abstract and Details
 * tables row by row. Failures reach the caller as a null result or as a FaultZone carrying a
 * no-response message, not as exceptions.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Newtonsoft.Json;
using belmemex.util;
using belmemex.util.methodInterfaceObjects;
using ProcessLayerDef;
using ProcessLayerDef.Diagnostic;
using FZ = FaultZone.TagLoader;
namespace belmemex.processlayer
{
    using FaultZone = ProcessLayerDef.Diagnostic.FaultZone;

    public class Diagnostic
    {
        /// <summary>
        /// All four references are held as object and used through dynamic, so a missing member or
        /// a null reference shows up only at run time; the surrounding try blocks turn it into a
        /// null or no-response result.
        /// </summary>
        object _pdl, _ui, _report, _calcFaultZone; 	
        string _assemblyLocation;

        /// <summary>
        /// Copies the process, UI, report and location references in one step. The fault-zone
        /// component is not set here, since getFaultZone's local branch fetches it from the UI on
        /// every call.
        /// </summary>
        public void setRefObjects(ReferenceObjects ref_objects)
        {
            _pdl = ref_objects.Pdo;
            _ui = ref_objects.UI;
            _report = ref_objects.Report;
            _assemblyLocation = ref_objects.Location;

        }
        public object setReportRef { set { _report = value; } }
        public string setLocation { set { _assemblyLocation = value; } }
        public void setUIRef(ref object ui) { _ui = ui; }
        /// <summary>
        /// Only getFaultZone_local reads this field directly; getFaultZone overwrites it from the
        /// UI before calling that method.
        /// </summary>
        public void setFZRef(ref object fz) { _calcFaultZone = fz; }
        public void setPDoRef(ref object pdl) { _pdl = pdl; }
        public object UI()
        {
            return _ui;
        }

        /// <summary>
        /// Reads connectToken.isWebServices late-bound from the process object, so it throws if no
        /// process object has been set.
        /// </summary>
        public bool isWebServices()
        {
            return ((dynamic)_pdl).connectToken.isWebServices;
        }

        /// <summary>
        /// Any exception escaping either branch yields null, including one from isWebServices or
        /// getComponentRef. getFaultZone_local catches its own errors, so from that branch the
        /// caller gets a FaultZone with a no-response message instead.
        /// </summary>
        public FaultZone getFaultZone(string asset_org_site, string asset_uuid)
        {
            FaultZoneInfo info = new FaultZoneInfo();
            int method_id;
            string method_uri;
            webAPIInterfaces fz;

            try
            {
                if (isWebServices())
                {
                    method_id = 1;
                    // The site and UUID are inserted into the path as given, e.g. site "A1" and
                    // UUID "u9" give "api/Diagnostic/Asset/A1/u9/FaultZone".
                    method_uri = "api/Diagnostic/Asset/" + asset_org_site + "/" + asset_uuid + "/FaultZone";
                    fz = new webAPIInterfaces();
                    // The process object is passed by reference together with method id 1 and the
                    // relative path; the reply is expected to be JSON matching FaultZone.
                    string response = fz.runAPICall(ref _pdl, method_id, method_uri);
                    FaultZone fzres = JsonConvert.DeserializeObject<FaultZone>(response);
                    return fzres;
                }
                else
                {
                    // Looked up again on each local call, so the component used is whatever the UI
                    // currently returns under this name.
                    _calcFaultZone = ((dynamic)_ui).getComponentRef("CalcFaultZone");
                    return getFaultZone_local(asset_org_site, asset_uuid);
                }
            }
            catch (Exception e)
            {
                return null;
            }
        }

        /// <summary>
        /// Needs _calcFaultZone to be set beforehand, by getFaultZone or setFZRef. On success the
        /// result is marked complete; on any exception a fresh FaultZone marked as having no
        /// response is returned rather than null.
        /// </summary>
        public FaultZone getFaultZone_local(string asset_org_site, string asset_uuid)
        {
            FaultZonesByAsset dbinfo = new FaultZonesByAsset();
            try
            {
                DataSet ds = new DataSet();
                string class_per_test = "";
                // The component fills ds through the reference; the false and empty-string
                // arguments are fixed values at this call.
                object result = ((dynamic)_calcFaultZone).calcFaultZone(ref ds, asset_org_site, asset_uuid, false, "", ref class_per_test);
                // Reading Rows[0] throws when the AssetInfo table is empty or absent, which sends
                // an asset the calculation returned nothing for to the no-response result below.
                string assetTypeId = Convert.ToString(ds.Tables["AssetInfo"].Rows[0]["AssetTypeId"]); 

                FaultZone fzres;
                fzres = convert_dsFaultZoneToObj(ds, asset_uuid, asset_org_site);
                // When conversion fails it returns null, and this call then throws, so that case
                // also ends in the no-response result.
                fzres.setMessageComplete();
                return fzres;
            }
            catch (Exception e)
            {
                FaultZone fz = new FaultZone();
                fz.setMessageNoResponse();
                return fz;
            }

        }
        /// <summary>
        /// Finds the AssetInfo row whose UUID and site match the request, then copies the Abstract
        /// and Details rows in full, without filtering them by asset. A missing table or column
        /// throws and makes the whole result null. A failure in one detail's tag loading only skips
        /// that detail's Source.
        /// </summary>
        private FaultZone convert_dsFaultZoneToObj(DataSet faultzone_dataset, String asset_uuid, string asset_org_site)
        {

            FaultZone fzres = new FaultZone();

            FZ.FaultZoneTagLoader tag_loader = new FZ.FaultZoneTagLoader();

            try
            {
                // Counts only the rows that did not match, so at the first matching row it equals
                // that row's index in the table.
                int row = 0;
                foreach (DataRow r in faultzone_dataset.Tables["AssetInfo"].Rows)
                {
                    string r_asset_uuid, r_asset_org_site;
                    r_asset_uuid = Convert.ToString(r["AssetUUID"]);
                    r_asset_org_site = Convert.ToString(r["AssetOrgSite"]);

                    // Both values are compared as exact strings after Convert.ToString, so case or
                    // spacing differences mean no match.
                    if (r_asset_uuid == asset_uuid && r_asset_org_site == asset_org_site)
                    {
                        if (faultzone_dataset.Tables["AssetInfo"].Rows.Count > 0)
                        {
                            ProcessLayerDef.Diagnostic.AssetInfo asset_info = new ProcessLayerDef.Diagnostic.AssetInfo();
                            DataRow drAssetInfo = faultzone_dataset.Tables["AssetInfo"].Rows[row];
                            asset_info.AssetUUID = Convert.ToString(drAssetInfo["AssetUUID"]);
                            asset_info.AssetOrgSite = Convert.ToString(drAssetInfo["AssetOrgSite"]);
                            asset_info.AssetName = Convert.ToString(drAssetInfo["AssetName"]);
                            asset_info.AssetLocation = Convert.ToString(drAssetInfo["AssetLocation"]);
                            asset_info.AsDbId = Convert.ToString(drAssetInfo["as_db_id"]);
                            asset_info.AsDbSite = Convert.ToString(drAssetInfo["as_db_site"]);
                            asset_info.AsTypeCode = Convert.ToString(drAssetInfo["as_type_code"]);
                            asset_info.UserAssetId = Convert.ToString(drAssetInfo["user_asset_id"]);
                            asset_info.AssetTypeId = Convert.ToString(drAssetInfo["AssetTypeID"]);
                            fzres.AssetInfo = asset_info;


                        }

                        // The lists are created fresh for each matching AssetInfo row and filled
                        // from the whole table each time.
                        if (faultzone_dataset.Tables["Abstract"].Rows.Count > 0)
                        {
                            fzres.Abstract = new List<Abstract>();
                            foreach (DataRow d in faultzone_dataset.Tables["Abstract"].Rows)
                            {
                                Abstract abs = new Abstract();

                                abs.FaultZone = Convert.ToString(d["FaultZone"]);
                                abs.Condition = Convert.ToString(d["Condition"]);
                                abs.BackColor = Convert.ToString(d["backcolor"]);
                                abs.ForeColor = Convert.ToString(d["forecolor"]);
                                // A DBNull or empty bold counts as false; Convert.ToBoolean throws on
                                // other text that isn't a boolean, which makes the whole conversion
                                // return null. Details keeps bold as a string, so it doesn't have this failure.
                                abs.Bold = d["bold"] != DBNull.Value && Convert.ToString(d["bold"]).Trim() != "" && Convert.ToBoolean(d["bold"]);
                                abs.FaultZone_ID = Convert.ToString(d["FaultZone_ID"]);
                                abs.SeverityRank = Convert.ToString(d["severity_rank"]);
                                fzres.Abstract.Add(abs);
                            }
                        }

                        if (faultzone_dataset.Tables["Details"].Rows.Count > 0)
                        {
                            fzres.Details = new List<Details>();
                            foreach (DataRow d in faultzone_dataset.Tables["Details"].Rows)
                            {
                                Details de = new Details();
                                de.FaultZone = Convert.ToString(d["FaultZone"]);
                                de.TestTypeName = Convert.ToString(d["TestTypeName"]);
                                de.TestTypeLabel = Convert.ToString(d["TestTypeLabel"]);
                                de.Value = Convert.ToString(d["Value"]);
                                de.TestDate = Convert.ToString(d["TestDate"]);
                                de.BackColor = Convert.ToString(d["backColor"]);
                                de.ForeColor = Convert.ToString(d["foreColor"]);
                                de.SubZone = Convert.ToString(d["SubZone"]);
                                de.Bold = Convert.ToString(d["bold"]);
                                de.FaultZoneId = Convert.ToString(d["FaultZone_ID"]);
                                de.belmemex_mloc_base_type_id = Convert.ToString(d["belmemex_mloc_base_type_id"]);
                                de.TestTypeID = Convert.ToString(d["TestTypeId"]);
                                de.mlocUUID = Convert.ToString(d["meas_loc_UUID"]);
                                de.tech_class_name = Convert.ToString(d["tech_class_name"]);

                                // If the tag loader throws, the detail is still added below, just
                                // without a Source.
                                try
                                {
                                    // DBNull is recognised by its type name. Only a non-null Tag
                                    // leads to the loader, which receives the whole detail row.
                                    if (d["Tag"].GetType().FullName != "System.DBNull")
                                    {
                                        FZ.FaultZoneTag ft = tag_loader.loadFaultzoneTag(d);
                                        Source source = new Source();
                                        source.AssetOrgSite = ft.AssetOrgSite;
                                        source.AssetUUID = ft.AssetUUID;
                                        source.AsDbSite = ft.AsDbSite;
                                        source.AsDbId = ft.AsDbId;
                                        source.AsTypeCode = ft.AsTypeCode;
                                        source.AssetName = ft.AssetName;
                                        source.BelmemexTechClassId = ft.BelmemexTechClassId;
                                        source.TestTypeId = ft.TestTypeId;
                                        source.BelmemexAsSectId = ft.BelmemexAsSectId;
                                        source.BelmemexAsSectName = ft.BelmemexAsSectName;
                                        source.BelmemexClassName = ft.BelmemexClassName;
                                        source.TestName = ft.TestName;
                                        source.MaxOfGmtEvent = ft.MaxOfGmtEvent;
                                        source.TestTypeLabel = ft.TestTypeLabel;
                                        de.Source = source;
                                    }
                                }
                                catch
                                {

                                }
                                fzres.Details.Add(de);
                            }
                        }
                    }
                    else
                    {
                        // Matching rows do not advance the counter, which keeps the index used for
                        // the AssetInfo read in step with the first match.
                        row += 1;
                    }
                }

                // Returned even when no row matched; in that case AssetInfo, Abstract and Details
                // are left unset.
                return fzres;
            }
            catch (Exception e)
            {
                // getFaultZone_local turns this null into its no-response result, because calling
                // setMessageComplete on it throws.
                return null;
            }

        }
    }
}
