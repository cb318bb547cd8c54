/*
 * Returns the latest test date for each of two tech classes for one asset. When the data object
 * reports web services, it calls a REST path and deserializes the JSON. Otherwise it asks that
 * object for last-test rows and builds the result itself. The caller must hand over the data
 * object through setPDoRef before any lookup, because isWebServices and the local query reach it
 * through dynamic binding.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;

namespace belmemex.processlayer
{
    public class Test
    {
        /// <summary>
        /// Members of _pdl are bound at run time, so a null or wrong object fails only when a
        /// lookup first touches it.
        /// </summary>
        object _pdl = null;
        private object ui = null;
        private object report = null;
        private string assemblyLocation;

        public object setReportRef
        {
            set
            {
                this.report = value;
            }
        }
        public string setLocation
        {
            set
            {
                this.assemblyLocation = value;
            }
        }
        public void setUIRef(ref object ui)
        {

            this.ui = ui;
        }
        public void setPDoRef(ref object pdl)
        {
            this._pdl = pdl;
        }
        /// <summary>
        /// Picks the branch in getLastTestEvents by reading connectToken.isWebServices from _pdl at
        /// call time.
        /// </summary>
        public bool isWebServices()
        {
            return ((dynamic)this._pdl).connectToken.isWebServices;
        }


        public ProcessLayerDef.LastTestClassEvent getLastTestEvents(string asset_org_site, string asset_uuid)
        {
            ProcessLayerDef.TestEventInfo tei;
            ProcessLayerDef.LastTestClassEvent rlte;


            try
            {
                tei = new ProcessLayerDef.TestEventInfo();
                rlte = new ProcessLayerDef.LastTestClassEvent();

                
                //who it id data web or local
                if (this.isWebServices())
                {
                    int method = 1;
                    // Example: site "A1" and uuid "abc" give "api/test/testevents/A1/abc", with
                    // both values inserted as given.
                    string api = "api/test/testevents/" + asset_org_site + "/" + asset_uuid;

                    util.webAPIInterfaces iwebAPIInterfaces = new util.webAPIInterfaces();
                    string results = iwebAPIInterfaces.runAPICall(ref _pdl, method, api);
                    // The web branch returns whatever the JSON holds; it does not apply the local
                    // branch's two-measurement layout.
                    rlte = Newtonsoft.Json.JsonConvert.DeserializeObject<ProcessLayerDef.LastTestClassEvent>(results);
                }
                else
                {
                    rlte = this.getLastTestEvents_local(asset_org_site, asset_uuid);
                }
            }
            catch (Exception ex)
            {
                // A bare throw passes the original exception and its stack trace to the caller
                // unchanged.
                throw;
            }

            return rlte;
        }


        /// <summary>
        /// Always returns exactly two measurements, EMAX (class "2") first and MCE (class "1")
        /// second. Recorded stays unset when no row exists for a class.
        /// </summary>
        public ProcessLayerDef.LastTestClassEvent getLastTestEvents_local(string asset_org_site, string incoming_asset_uuid)
        {
            ProcessLayerDef.LastTestClassEvent rlte;


            try
            {
                //build passable dalpatient
                rlte = new ProcessLayerDef.LastTestClassEvent();
                // new Guid throws a FormatException for a malformed uuid before any data query
                // runs.
                rlte.oAsset = new ProcessLayerDef.Asset() { AssetOrgSite = asset_org_site, asset_UUID = new Guid(incoming_asset_uuid) }; ;

                DataSet patientSet = new DataSet();
                DataSet myDataSet = new DataSet();
                DataTable dtpatientSet = new DataTable("patients");
                dtpatientSet.Columns.Add("asset_org_site");
                dtpatientSet.Columns.Add("asset_UUID");
                dtpatientSet.Rows.Add(new object[] { asset_org_site, incoming_asset_uuid });
                patientSet.Tables.Add(dtpatientSet);

                //call service so that we need nothing but services layer - local or remote will know how to handle the request;
                myDataSet = ((dynamic)this._pdl).getAssetLastTestDateByHealthLevel(true, "-1", ref patientSet, "", "1");

                // Filters are string comparisons on the first returned table. When several rows
                // match a class, only the first row is used.
                DataRow[] result_emax = myDataSet.Tables[0].Select("belmemex_tech_class_id = '2'");
                DataRow[] result_mce = myDataSet.Tables[0].Select("belmemex_tech_class_id = '1'");


                rlte.oMeasurement = new List<ProcessLayerDef.Measurement>();
                if (result_emax.Length != 0)
                {
                    ProcessLayerDef.Measurement epi = new ProcessLayerDef.Measurement() { Recorded = result_emax[0]["Latest_Test_Date"].ToString() };
                    epi.oTechClassType = new ProcessLayerDef.TechClassType() { TechClassID = "2", Tag = "EMAX" };

                    // Only a measurement_source of exactly "3" sets IsEAM. Any other value sets
                    // false, including DBNull, whose ToString gives "".
                    if (result_emax[0]["measurement_source"].ToString() == "3")
                    {
                        epi.IsEAM = true;

                    }
                    else
                    {
                        epi.IsEAM = false;
                    }
                    
                    rlte.oMeasurement.Add(epi);
                }
                else
                {
                    ProcessLayerDef.Measurement epi = new ProcessLayerDef.Measurement();
                    epi.oTechClassType = new ProcessLayerDef.TechClassType() { TechClassID = "2", Tag = "EMAX" };
                    rlte.oMeasurement.Add(epi);
                }

                if (result_mce.Length != 0)
                {
                    ProcessLayerDef.Measurement mce = new ProcessLayerDef.Measurement() { Recorded = result_mce[0]["Latest_Test_Date"].ToString() };
                    mce.oTechClassType = new ProcessLayerDef.TechClassType() { TechClassID = "1", Tag = "MCE" };
                    rlte.oMeasurement.Add(mce);
                }
                else
                {
                    ProcessLayerDef.Measurement epi = new ProcessLayerDef.Measurement();
                    epi.oTechClassType = new ProcessLayerDef.TechClassType() { TechClassID = "1", Tag = "MCE" };
                    rlte.oMeasurement.Add(epi);
                }



                // Success is set only after both measurements are built; any earlier exception
                // propagates instead.
                rlte.oAPIMessage = new ProcessLayerDef.APIMessage() { Success = 1, MessageCode = 1, MessageText = "Success" };
            }
            catch (Exception ex)
            {
                throw;
            }

            return rlte;
        }
    }
}
