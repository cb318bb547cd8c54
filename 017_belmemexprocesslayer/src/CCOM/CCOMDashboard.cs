using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using PLDSDataClass = ProcessLayerDef.DTOs;

namespace belmemex.processlayer.CCOM
{
  public class CCOMDashboard
  {
    //PL
    private dynamic _calcFaultZone;

    //PDL
    private dynamic _pdl;

    //PL
    private dynamic _PL;
    private string _assemblyLocation;
    private static string _lastUsedSubZone;

    //This is set on PLComponent start up so we know where the XML file is.
    public void setAssembly(string newAssembly)
    {
      _assemblyLocation = newAssembly;
    }

    //Setting the references to the CCOM and PL Fault Zone object (yes same name different classes)
    public void setFZRef(object faultZone)
    {
      _calcFaultZone = faultZone;
    }

    //setting the reference to PDL
    public void setPDLRef(object PDL)
    {
      _pdl = PDL;
    }

    //setting the reference to PL
    public void setPLRef(object PL)
    {
      _PL = PL;
    }

    /// <summary>
    /// Gets a list of FaultZones based on time for a giving site.
    /// </summary>
    /// <param name="site_uuid">Site UUID</param>
    /// <param name="min_utc">Min UTC</param>
    /// <param name="count_only">True if just one count, or false if giving a list</param>
    /// <returns>List of FaultZones</returns>
    public dynamic getFaultZoneListByTime(string site_uuid, string min_utc, bool count_only)
    {
      //Error Handling list
      Dictionary<int, string> error_code_and_message = new Dictionary<int, string>();

      // Any exception from the local call becomes a dictionary keyed by status 500 instead of a
      // JSON string, so callers must handle both return shapes.
      try
      {
        dynamic return_value = local_getFaultZoneListByTime(site_uuid, min_utc, count_only);
        return return_value;
      }
      catch (Exception)
      {
        error_code_and_message[500] = "true.";
        return error_code_and_message;
      }
    }

    /// <summary>
    /// Do the FaultZone Dashboard
    /// </summary>
    /// <param name="asset_uuid">Asset UUID</param>
    /// <param name="calc_faultzone_obj">FaultZone</param>
    public dynamic getFaultZone_local(string asset_uuid, dynamic calc_faultzone_obj)
    {
      //Error Handling list
      Dictionary<int, string> error_code_and_message = new Dictionary<int, string>();

      try
      {
        // The calc_faultzone_obj argument is not used. The dashboard always goes through the
        // _calcFaultZone field set by setFZRef.
        string now_in_time = belmemex.util.General.getCurrentGMTFormat();
        // The current time is trimmed to the same "…ss.fffZ" shape used for all other date-times
        // in the reply.
        now_in_time = fixTrailingZeroesAndAddZ(now_in_time);

        dynamic return_value = getCCOMDashboard_Local(now_in_time, asset_uuid);
        return return_value;
      }
      catch (Exception)
      {
        error_code_and_message[500] = "true.";
        return error_code_and_message;
      }
    }
    #region "Local Section"

    /// <summary>
    /// Gets a list of FaultZones based on time for a giving site.
    /// </summary>
    /// <param name="site_uuid">Site UUID</param>
    /// <param name="min_utc">Min UTC</param>
    /// <param name="count_only">True if just one count, or false if giving a list</param>
    /// <returns>List of FaultZones</returns>
    public dynamic local_getFaultZoneListByTime(string site_uuid, string min_utc, bool count_only)
    {
      //Error Handling list
      Dictionary<int, string> error_code_and_message = new Dictionary<int, string>();

      //Build the response object
      PLDSDataClass.CCOMFaultZoneDTORoot response = new PLDSDataClass.CCOMFaultZoneDTORoot();
      PLDSDataClass.CCOMFaultZoneDTO faultZones = new PLDSDataClass.CCOMFaultZoneDTO();
      PLDSDataClass.CCOMAssetFZRoot cCOMData = new PLDSDataClass.CCOMAssetFZRoot();
      PLDSDataClass.CCOMAPIMessage cCOMAPIMessage = new PLDSDataClass.CCOMAPIMessage();
      PLDSDataClass.Entity entity = new PLDSDataClass.Entity(false);
      string siteCode;

      //Errors
      string errors = "";
      string errors1 = "";
      Boolean hadErrors = false;

      //Setup objects in the DTO
      faultZones.CCOMData = cCOMData;
      response.getAssetsWithMeasurementEvents = faultZones;
      faultZones.APIMessage = cCOMAPIMessage;

      //Setup entity data
      entity.site.UUID = site_uuid;
      response.getAssetsWithMeasurementEvents.parameter.entities.Add(entity);

      try
      {
        //Check to see if this is the test time. If so send back the Bad Time Format (L502)
        if(checkForBadTime(min_utc, ref error_code_and_message))
        {
          // checkForBadTime has already filled the dictionary with 400, so it is returned as is.
          return error_code_and_message;
        }

        // The filter echoes min_utc as the caller sent it, before it is reformatted for the query.
        response.getAssetsWithMeasurementEvents.parameter.filters.Add("minutc", min_utc);

        //Fix the format for the database
        fixDateTimeToDatabase(min_utc);

        //We have to get rid of them to make the data compare work for the database
        min_utc = fixTrailingZeroesAndAddZ(min_utc);
        // Order matters: trim zeros and add Z first, then strip Z and pad to 29 characters. Both
        // forms of the same instant, such as "…10.42Z" and "…10.4200000Z", therefore end up as the
        // same padded string.
        min_utc = fixDateTimeToDatabase(min_utc);
      }
      catch (Exception)
      {
        // A failure while checking or reformatting min_utc is reported as a bad request (400), not
        // 500.
        error_code_and_message[400] = "true.";
        return error_code_and_message;
      }

      if(count_only == true)
      {
        response.getAssetsWithMeasurementEvents.parameter.filters.Add("countOnly", count_only.ToString());
      }

      DataSet dataset;
      String rowCount;
      try
      {
        //CCOM Site UUID comes into this call not the icontrol site UUID. We have to get that
        //first then we use that dataset to get what we want elserwhere.
        DataSet sitedataset = _pdl.getSitesListByUUID(site_uuid, false, false, ref errors);

        // An unknown site UUID leaves no row here. The catch below turns that into an empty
        // success reply rather than an error.
        siteCode = sitedataset.Tables["site"].Rows[0]["site_code"].ToString();
      }
      catch (Exception)
      {
        string return_value1 = SendBackEmptyFZList(response, cCOMAPIMessage);
        return return_value1;
      }

      dataset = _pdl.getAssetAllTechTypeLastTestDate(siteCode, min_utc, "", count_only, ref errors1);

      // On this call the errors1 ref argument carries the row count and not an error text. The
      // loop bound and rowCount both depend on it being a decimal integer string.
      rowCount = errors1;

      //Check for a count only response
      if (count_only == true)
      {
        // For a count-only reply the assets array is removed, so only the APIMessage rowCount
        // carries the answer.
        response.getAssetsWithMeasurementEvents.CCOMData.assets = null;

        cCOMAPIMessage.messageCode = 1.ToString();
        cCOMAPIMessage.messageCode = fixMessageCodeNumbers(cCOMAPIMessage.messageCode);
        cCOMAPIMessage.success = "1";
        cCOMAPIMessage.messageText = "Success";
        cCOMAPIMessage.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
        cCOMAPIMessage.rowCount = rowCount;

        // The count-only reply skips the "@@type" substitution that the list reply applies.
        string json_string_countonly = Newtonsoft.Json.JsonConvert.SerializeObject(response);
        return json_string_countonly;
      }

      //Fill out the array
      for (int i = 0; i < Int32.Parse(rowCount); i++)
      {
        try
        {
          PLDSDataClass.CCOMAssetFZ asset = new PLDSDataClass.CCOMAssetFZ();
          asset.UUID = dataset.Tables["q_belmemex_all_tech_type_last_test_event"].Rows[i]["asset_UUID"].ToString();
          asset.dashBoard = null;
          asset.shortName.text = dataset.Tables["q_belmemex_all_tech_type_last_test_event"].Rows[i]["user_tag_ident"].ToString();
          asset.infoSourse.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

          //Check for Portable (include it only if we have a User Asset Tag)
          if (!String.IsNullOrEmpty(dataset.Tables["q_belmemex_all_tech_type_last_test_event"].Rows[i]["lc_user_as_tag"].ToString()))
          {
            PLDSDataClass.CCOMProperties properties = new PLDSDataClass.CCOMProperties();
            properties.shortName.text = "User Asset ID";
            properties.UUID = Guid.NewGuid().ToString();
            properties.valueContent = new PLDSDataClass.ValueContent(dataset.Tables["q_belmemex_all_tech_type_last_test_event"].Rows[i]["lc_user_as_tag"].ToString());
            asset.properties.Add(properties);
          }
          else
          {
            // Null rather than an empty list, so an asset without a user tag has no properties
            // field in the JSON.
            asset.properties = null;
          }


          //Portables do not have a Health level or assessment at this time.
          if (asset.healthAssessment.Count == 0)
          {
            asset.healthAssessment = null;
          }

          cCOMData.assets.Add(asset);
        }
        catch (Exception)
        {
          //Do Nothing
          hadErrors = true;
        }
      }

      //This means we got back nothing... send empty array
      if (errors1.Equals("0"))
      {
        response.getAssetsWithMeasurementEvents.CCOMData.assets = null;
      }

      //Fill out the success message
      cCOMAPIMessage.messageCode = 1.ToString();
      cCOMAPIMessage.messageCode = fixMessageCodeNumbers(cCOMAPIMessage.messageCode);
      cCOMAPIMessage.success = "1";
      cCOMAPIMessage.messageText = "Success";
      cCOMAPIMessage.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
      cCOMAPIMessage.rowCount = rowCount;

      // The failure values overwrite the success values set just above. success becomes "0" while
      // rowCount still reports the queried count, including rows that were skipped.
      if (hadErrors)
      {
        cCOMAPIMessage.messageCode = 1016.ToString();
        cCOMAPIMessage.messageCode = fixMessageCodeNumbers(cCOMAPIMessage.messageCode);
        cCOMAPIMessage.success = "0";
        cCOMAPIMessage.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
        cCOMAPIMessage.messageText = "Incomplete Data";
        cCOMAPIMessage.rowCount = rowCount;
      }

      //Finally fill out the response and send it back as a JSON string
      string json_string = Newtonsoft.Json.JsonConvert.SerializeObject(response);
      // The DTOs carry a placeholder member name that cannot be written as "@@type" in C#. The raw
      // text is swapped after serialization, so any value that contains the same text would be
      // changed too.
      json_string = json_string.Replace("DevDeclaredTypeName8", "@@type");
      return json_string;
    }

    /// <summary>
    /// Builds the Dashboard
    /// </summary>
    /// <param name="assessed_time">Time right now</param>
    /// <param name="asset_uuid">Asset UUID</param>
    /// <returns>A Dashboard</returns>
    public string getCCOMDashboard_Local(string assessed_time, string asset_uuid)
    {
      //Errors
      string errors = "";
      bool hadErrors = false;

      //Dashboards
      PLDSDataClass.dashboardAssetbaseDTORoot dashboardAssetbaseDTORoot = new PLDSDataClass.dashboardAssetbaseDTORoot();    //getAssetDashboards
      PLDSDataClass.dashboardAssetBaseDTO dashboardAssetBaseDTO = new PLDSDataClass.dashboardAssetBaseDTO();      //getAssetDashboards
      PLDSDataClass.CCOMAssetSingleFZRoot CCOMData = new PLDSDataClass.CCOMAssetSingleFZRoot();                   //CCOMData
      PLDSDataClass.CCOMAssetFZ asset = new PLDSDataClass.CCOMAssetFZ();                                          //asset
      PLDSDataClass.CCOMProperties properties = new PLDSDataClass.CCOMProperties();                               //properties
      PLDSDataClass.DashboardType dashboardType_parent = new PLDSDataClass.DashboardType();                       //types
      PLDSDataClass.Dashboard faultzone_dashboard = new PLDSDataClass.Dashboard();                                //dashboard FaultZone
      PLDSDataClass.Dashboard subzone_dashboard = new PLDSDataClass.Dashboard();                                  //dashboard SubZone
      PLDSDataClass.Dashboard measure_dashboard = new PLDSDataClass.Dashboard();                                  //dashboard measurement
      PLDSDataClass.CCOMAPIMessage ccom_api_message = new PLDSDataClass.CCOMAPIMessage();                         //APIMessage
      PLDSDataClass.Param  param = new PLDSDataClass.Param();                                                     //parameter
      PLDSDataClass.Entity entity;                                                                                //entities
      PLDSDataClass.DashboardAssociation dashboardAssociation = new PLDSDataClass.DashboardAssociation();         //dashboardAssociations

      //Datasets to read in.
      DataSet xml_mapper_dataset = new DataSet();
      DataSet health_assessment_dataset = new DataSet();
      DataSet var_assessed_dataset = new DataSet();

      //Read in the mapping file
      string faultzone_mapping_file = System.IO.Path.Combine(_assemblyLocation, "Req", "CCOMMapping.xml");
      DataRow[] tag_datarow_array = null;
      string site_id = null;
      // The mapping file is read on every call. The tables used below must exist in it:
      // dashboardType, health_level_type, measurement_location_type, region_type and UOM.
      xml_mapper_dataset.ReadXml(faultzone_mapping_file);

      //Set up the DTO root and main objects
      CCOMData.asset = asset;
      dashboardAssetBaseDTO.CCOMData = CCOMData;
      dashboardAssetbaseDTORoot.getAssetDashboards = dashboardAssetBaseDTO;
      faultzone_dashboard.type = dashboardType_parent;
      asset.dashBoard = faultzone_dashboard;
      dashboardAssetBaseDTO.APIMessage = ccom_api_message;
      dashboardAssetBaseDTO.parameter = param;
      param.filters = null;

      //Setup entity
      entity = new PLDSDataClass.Entity(true);
      entity.asset.UUID = asset_uuid;
      param.entities.Add(entity);

      string asset_list_errors = "";
      DataSet asset_info_dataset = _pdl.getAssetsList("", asset_uuid, false, ref asset_list_errors);
      DataRow[] thisRows;

      try
      {
        // An asset UUID with no asset row ends in an empty success reply, with asset null and
        // rowCount "0".
        site_id = asset_info_dataset.Tables["asset"].Rows[0]["asset_org_site"].ToString();
      }
      catch (Exception)
      {
        string return_value = SendBackEmptyFZ(dashboardAssetbaseDTORoot, ccom_api_message);
        return return_value;
      }

      // The result of this call is not used by anything that follows.
      CheckIfCanUseCached(asset_uuid, site_id, asset_info_dataset);

      // This fills var_assessed_dataset by ref (AssetInfo, Details, Abstract). The falsy check
      // below must come before any read of those tables.
      dynamic faultzone_dataset_json = _calcFaultZone.calcFaultZoneCCOMStyle(ref var_assessed_dataset, site_id, asset_uuid, asset_info_dataset, false);
      // A false result means there is no fault-zone data for the asset, and it produces the same
      // empty success reply as an unknown asset.
      if (!faultzone_dataset_json)
      {
        //Need to make sure that this dashboard comes back empty if no device
        string return_value = SendBackEmptyFZ(dashboardAssetbaseDTORoot, ccom_api_message);
        return return_value;
      }


      #region "Asset"

      //Get information on the asset
      //NEW Added User Asset Tag in 9/11/2018 if does not exist use cold do not show it
      string user_asset_id = asset_info_dataset.Tables["asset"].Rows[0]["lc_user_as_tag"].ToString();
      if (String.IsNullOrEmpty(user_asset_id))
      {
        asset.properties = null;
      }
      else
      {
        properties = new PLDSDataClass.CCOMProperties();
        properties.UUID = Guid.NewGuid().ToString();
        properties.shortName.text = "User Asset ID";
        properties.valueContent = new PLDSDataClass.ValueContent(asset_info_dataset.Tables["asset"].Rows[0]["lc_user_as_tag"].ToString());
        asset.properties.Add(properties);
      }

      #endregion "Asset"

      #region "Health Assessment"

      // Filled before the asset UUID and name are set. addHealthAssessment reads row 0 of
      // asset_health and throws if that table is empty.
      health_assessment_dataset = _pdl.getCComAssetHealthByAsset(asset_uuid, "", "", 1, false, ref errors);

      addHealthAssessment(health_assessment_dataset, asset, assessed_time);

      //Set up DTO in the asset
      asset.UUID = var_assessed_dataset.Tables["AssetInfo"].Rows[0]["AssetUUID"].ToString();
      asset.shortName.text = asset_info_dataset.Tables["asset"].Rows[0]["user_tag_ident"].ToString();

      #endregion "Health Assessment"

      #region "FaultZone Dashboard"

      //Clean out everything
      thisRows = xml_mapper_dataset.Tables["dashboardType"].Select("faultzone_id = '0'");

      //Build faultzone object and add to root list
      faultzone_dashboard.shortName.text = "FaultZone";
      faultzone_dashboard.type.shortName.text = thisRows.FirstOrDefault()["shortName"].ToString();
      faultzone_dashboard.type.UUID = thisRows.FirstOrDefault()["UUID"].ToString();
      faultzone_dashboard.measurementLocations = null;

      // The Details rows are expected to be grouped by FaultZone_id, with rows of one subzone next
      // to each other. Each change from the previous row's FaultZone_id starts a new fault-zone
      // dashboard, so a fault zone that appears again later becomes a second entry.
      for (int j = 0; j < var_assessed_dataset.Tables["Details"].Rows.Count; j++)
      {
        //Check for the first time through or there is an empty subzone add it to the main faultzone
        DataRow[] subzone_datarow;
        string subZone_id = var_assessed_dataset.Tables["Details"].Rows[j]["SubZone_id"].ToString();
        // subZone_id is put straight into the Select filter. A quote in the value breaks the
        // expression.
        subzone_datarow = xml_mapper_dataset.Tables["dashboardType"].Select("faultzone_id = '" + subZone_id + "'");

        //If it passes the test.. Tag is not NULL
        if (var_assessed_dataset.Tables["Details"].Rows[j]["meas_loc_UUID"].GetType().FullName != "System.DBNull")
        {
          //Casting out - Could get removed during refactoring.
          DataRow PDUTag2 = (DataRow)var_assessed_dataset.Tables["Details"].Rows[j]["Tag"];
          DataSet tagData2 = (DataSet)PDUTag2["TestDataDataSet"];
          string measloc_id2 = var_assessed_dataset.Tables["Details"].Rows[j]["meas_loc_UUID"].ToString();

          tag_datarow_array = tagData2.Tables["q_belmemex_test_scalar_data"].Select("meas_loc_UUID = '" + measloc_id2 + "'");
        }

        //First Time
        if (j == 0)
        {
          CreateNewFaultZone(var_assessed_dataset, ref dashboardType_parent, faultzone_dashboard, ref measure_dashboard, ref subzone_dashboard, ref dashboardAssociation, j, 
            subzone_datarow, xml_mapper_dataset, tag_datarow_array, assessed_time, ref hadErrors);
        }
        else
        {
          //Case 1 - Same Fault Zone            
          if (var_assessed_dataset.Tables["Details"].Rows[j]["FaultZone_id"].ToString().Equals(var_assessed_dataset.Tables["Details"].Rows[j - 1]["FaultZone_id"].ToString()))
          {
            //This is an empty SubZone then just keep adding them.
            if (var_assessed_dataset.Tables["Details"].Rows[j]["SubZone_id"].GetType().FullName == "System.DBNull")
            {
              //If you havea Subzone with a null name..show it!
              if (var_assessed_dataset.Tables["Details"].Rows[j]["meas_loc_UUID"].GetType().FullName != "System.DBNull")
              {
                //Call the To Measurement here
                AddPropertyToLocation(var_assessed_dataset, j, xml_mapper_dataset, measure_dashboard, tag_datarow_array, ref hadErrors);
              }
            }
            else if (var_assessed_dataset.Tables["Details"].Rows[j]["SubZone"].ToString().Equals(_lastUsedSubZone)) //This is the same SUBZONE  THEN JUST ADD IT
            {

              if (var_assessed_dataset.Tables["Details"].Rows[j]["meas_loc_UUID"].GetType().FullName != "System.DBNull")
              {

                //Call the To Measurement here
                AddMeasurementLocation(var_assessed_dataset, subzone_dashboard, j, xml_mapper_dataset, tag_datarow_array, ref hadErrors);
              }
            }
            else //this is a new subzone of the same faultzone
            {
              //Careful this is part of a blank SUBZONE hack
              if (subzone_dashboard.measurementLocations.Count == 0)
              {
                subzone_dashboard.measurementLocations = null;
              }

              subzone_dashboard = AddFaultZoneSubZone(var_assessed_dataset, measure_dashboard, subzone_dashboard, j, subzone_datarow);

              if (var_assessed_dataset.Tables["Details"].Rows[j]["meas_loc_UUID"].GetType().FullName != "System.DBNull")
              {
                //Call the To Measurement here
                AddMeasurementLocation(var_assessed_dataset, subzone_dashboard, j, xml_mapper_dataset, tag_datarow_array, ref hadErrors);
              }
            }
          }
          else
          {
            //If these are still null..make it null
            if (measure_dashboard.measurementLocations.Count == 0)
            {
              measure_dashboard.measurementLocations = null;
            }

            if (subzone_dashboard.measurementLocations.Count == 0)
            {
              subzone_dashboard.measurementLocations = null;
            }

            CreateNewFaultZone(var_assessed_dataset, ref dashboardType_parent, faultzone_dashboard, ref measure_dashboard, ref subzone_dashboard
              , ref dashboardAssociation, j, subzone_datarow, xml_mapper_dataset, tag_datarow_array, assessed_time, ref hadErrors);
          }
        }
      }

      //If there are no measurement locations on YoYo..make it null
      if (measure_dashboard.measurementLocations.Count == 0)
      {
        measure_dashboard.measurementLocations = null;
      }

      if (subzone_dashboard.measurementLocations.Count == 0)
      {
        subzone_dashboard.measurementLocations = null;
      }

      #endregion "FaultZone Dashboard"

      #region "APImessage"

      //Final success or error message info
      ccom_api_message.messageCode = 1.ToString();
      ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
      ccom_api_message.success = "1";
      ccom_api_message.messageText = "Success";
      ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
      ccom_api_message.rowCount = "1";

      // Any measurement that was skipped turns the whole dashboard into 1016 "Incomplete Data"
      // with success "0". The dashboard built so far is still returned.
      if (hadErrors)
      {
        ccom_api_message.messageCode = 1016.ToString();
        ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
        ccom_api_message.success = "0";
        ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
        ccom_api_message.messageText = "Incomplete Data";
        ccom_api_message.rowCount = "1";
      }

      #endregion "APImessage"

      //FINALLY SEND BACK JSON (SUCCESS)
      string json_string = Newtonsoft.Json.JsonConvert.SerializeObject(dashboardAssetbaseDTORoot);
      json_string = json_string.Replace("DevDeclaredTypeName8", "@@type");
      return json_string;
    }

    #region "Helper Sections"

    /// <summary>
    /// Creates a new FaultZone and SubZone off the main dashboard
    /// Adds the first measurement location to the SubZone. If there are multiple measurement
    /// locations in the same SubZone the later code takes over to add them to the right SubZone
    /// </summary>
    /// <param name="faultzone_dataset">FaultZone Dataset</param>
    /// <param name="dashboard_type">Dashboard Type Object</param>
    /// <param name="dashboard_object">Dashboard Object</param>
    /// <param name="return_dashboard">Return Dashboard</param>
    /// <param name="subzone_dashboard">SubZone Dashboard</param>
    /// <param name="dashboard_association">Dashboard Association</param>
    /// <param name="faultzone_row_index">Row to get the information from in FaultZone dataset</param>
    /// <param name="subzone_datarow">SubZone Information</param>
    /// <param name="xml_mapper_dataset">The mapping dataset</param>
    /// <param name="tag_datarow_array">measurement info needed for the second half of the call (second half is done in another call which is now this call</param>
    private static void CreateNewFaultZone(DataSet faultzone_dataset, ref PLDSDataClass.DashboardType dashboard_type, PLDSDataClass.Dashboard dashboard_object,
      ref PLDSDataClass.Dashboard return_dashboard, ref PLDSDataClass.Dashboard subzone_dashboard, ref PLDSDataClass.DashboardAssociation dashboard_association, 
      int faultzone_row_index, DataRow[] subzone_datarow, DataSet xml_mapper_dataset, 
      DataRow[] tag_datarow_array, string assessed_time, ref bool incomplete_data)
    {
      //Reset the lastusedsubzone because if we are working on an entirely new dashboard then there has been no last used subzone
      _lastUsedSubZone = "";

      //Defaults
      return_dashboard = new PLDSDataClass.Dashboard();
      subzone_dashboard = new PLDSDataClass.Dashboard();
      dashboard_association = new PLDSDataClass.DashboardAssociation();
      dashboard_type = new PLDSDataClass.DashboardType();

      //Build faultzone and append it to the dashboard for the asset
      return_dashboard.shortName.text = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["FaultZone"].ToString();

      DataRow[] thisRow;
      string faultzone_id = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["FaultZone_id"].ToString();
      // The lookup uses the column name FaultZone_ID while the other lookups use faultzone_id.
      // DataTable.Select column names are case-insensitive, so both forms match.
      thisRow = xml_mapper_dataset.Tables["dashboardType"].Select("FaultZone_ID = '" + faultzone_id + "'");

      dashboard_type.UUID = thisRow.FirstOrDefault()["UUID"].ToString();
      dashboard_type.shortName.text = thisRow.FirstOrDefault()["shortName"].ToString();

      string subzone_Id = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["SubZone_id"].ToString();


      //Start Building the health assessment
      string faultzone_name = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["FaultZone"].ToString();

      // The fault zone's severity is found through its name in Abstract, not its id. A name
      // containing a quote breaks the filter, and a missing match throws at FirstOrDefault().
      DataRow[] t = faultzone_dataset.Tables["Abstract"].Select("FaultZone = '" + faultzone_name + "'");
      string severity_level = t.FirstOrDefault()["severity_rank"].ToString();

      DataRow[] t1 = xml_mapper_dataset.Tables["health_level_type"].Select("severity_level = '" + severity_level + "'");

      PLDSDataClass.HealthAssessmentDTO hData = new PLDSDataClass.HealthAssessmentDTO();
      hData.healthLevelType.healthScale.numeric = t1.FirstOrDefault()["healthScale"].ToString();
      hData.healthLevelType.infoSource.UUID = t1.FirstOrDefault()["infoSource"].ToString();
      hData.healthLevelType.UUID = t1.FirstOrDefault()["UUID"].ToString();
      hData.healthLevelType.shortName.text = t1.FirstOrDefault()["shortName"].ToString();

      hData.UUID = Guid.NewGuid().ToString();
      hData.assessed.dateTime = assessed_time;
      hData.created.dateTime = assessed_time;
      hData.shortName.text = "Dashboard Condition Assessment";

      //Health Level
      hData.healthLevelPrecise.numeric = (float.Parse(hData.healthLevelType.healthScale.numeric) / 100).ToString("0.##");
      hData.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

      //Set in the FaultZone
      return_dashboard.healthAssessment = hData;

      //Check for Empty SubZone if so add Faultzone
      if (String.IsNullOrEmpty(subzone_Id))
      {
        subzone_dashboard.dashboardAssociations = null;
        return_dashboard.dashboardAssociations = null;

        if (faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["meas_loc_UUID"].GetType().FullName != "System.DBNull")
        {
          AddMeasurementLocation(faultzone_dataset, return_dashboard, faultzone_row_index, xml_mapper_dataset, tag_datarow_array, ref incomplete_data);
        }
      }
      else
      {
        //Add the SubZone and Measurement
        subzone_dashboard = AddFaultZoneSubZone(faultzone_dataset, return_dashboard, subzone_dashboard, faultzone_row_index, subzone_datarow);
        // Unlike the branch above, there is no null check on the measurement location here.
        // AddMeasurementLocation does that check itself.
        AddMeasurementLocation(faultzone_dataset, subzone_dashboard, faultzone_row_index, xml_mapper_dataset, tag_datarow_array, ref incomplete_data);
      }

      // The type is assigned only after the children have been added. This is the dashboard_type
      // instance created above; the ref parameter is replaced too.
      return_dashboard.type = dashboard_type;

      dashboard_association.dashboard = return_dashboard;
      dashboard_object.dashboardAssociations.Add(dashboard_association);
    }

    /// <summary>
    /// Adds a Measurement 
    /// </summary>
    /// <param name="faultzone_dataset">Dataset</param>
    /// <param name="faultzone_row_index">Row to read in</param>
    /// <param name="xml_mapper_dataset">XML Dataset</param>
    /// <param name="subzone_dashboard">Dashboard</param>
    private static void AddMeasurementLocation(DataSet faultzone_dataset, PLDSDataClass.Dashboard subzone_dashboard, int faultzone_row_index, DataSet xml_mapper_dataset, DataRow[] tag_datarow_array, ref bool incomplete_data)
    {
      // A row without a measurement location adds nothing and does not count as incomplete data.
      if (faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["meas_loc_UUID"].GetType().FullName == "System.DBNull")
      { }
      else
      {
        PLDSDataClass.MeasurementLocation Measuring = new PLDSDataClass.MeasurementLocation();
        PLDSDataClass.DashboardType MeasuringType = new PLDSDataClass.DashboardType();
        PLDSDataClass.UOMQuantity UOM = new PLDSDataClass.UOMQuantity();
        PLDSDataClass.SingleDataMeasurement SDMPL = new PLDSDataClass.SingleDataMeasurement();
        Measuring.type = MeasuringType;
        Measuring.UOMQuantity = UOM;
        Measuring.measurements.Add(SDMPL);
        try
        {
          //Get values out
          string belmemex_mloc_type_id = tag_datarow_array[0]["belmemex_mloc_type_id"].ToString();

          Measuring.UUID = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["meas_loc_UUID"].ToString();
          Measuring.shortName.text = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["TestTypeLabel"].ToString();
          Measuring.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

          //Make the measurement location type stuff
          DataRow[] thisRows;
          thisRows = xml_mapper_dataset.Tables["measurement_location_type"].Select("belmemex_mloc_type_id = '" + belmemex_mloc_type_id + "'");

          MeasuringType.infoSource.UUID = thisRows.FirstOrDefault()["infoSource"].ToString();
          MeasuringType.shortName.text = thisRows.FirstOrDefault()["shortName"].ToString();
          MeasuringType.UUID = thisRows.FirstOrDefault()["UUID"].ToString();

          UOM.UUID = thisRows.FirstOrDefault()["UOMQuantity_UUID"].ToString();
          UOM.shortName.text = thisRows.FirstOrDefault()["UOMQuantity_shortName"].ToString();
          UOM.infoSource.UUID = thisRows.FirstOrDefault()["UOMQuantity_infoSource"].ToString();


          //Alarm Stuffs (absdev/control limit)
          //NEW
          string fz_color = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["backColor"].ToString();
          // A white back color means no alarm region, so a triggered region is only added for
          // other colors. The color string must match a region_type row exactly.
          if (!fz_color.Equals("16777215"))
          {
            //Ok this is the right color but the wrong type of measuting stuff hold it please
            DataRow[] thisRows3;
            thisRows3 = xml_mapper_dataset.Tables["region_type"].Select("fz_color = '" + fz_color + "'");

            PLDSDataClass.MeasurementLocationTriggeredRegion triggeredOne = new PLDSDataClass.MeasurementLocationTriggeredRegion();
            triggeredOne.regionType.UUID = thisRows3.FirstOrDefault()["UUID"].ToString();
            triggeredOne.regionType.shortName.text = thisRows3.FirstOrDefault()["shortName"].ToString();
            triggeredOne.regionType.infoSource.UUID = thisRows3.FirstOrDefault()["infoSource"].ToString();

            if (Measuring.triggeredRegions == null)
            {
              Measuring.triggeredRegions = new List<PLDSDataClass.MeasurementLocationTriggeredRegion>();
              Measuring.triggeredRegions.Add(triggeredOne);
            }
            else
            {
              Measuring.triggeredRegions.Add(triggeredOne);
            }
          }

          //Add Measurement to measurement location
          AddMeasurementToLocation(faultzone_dataset, faultzone_row_index, xml_mapper_dataset, belmemex_mloc_type_id, SDMPL, tag_datarow_array);
          // The location is only added once the measurement has been built without errors. A
          // failure anywhere above leaves the dashboard without it.
          subzone_dashboard.measurementLocations.Add(Measuring);
        }
        catch (Exception)
        {
          //Just need to ignore
          //If one TAG does not get return it hoses the whole thing which should NOT happend...hence eating them!
          incomplete_data = true;
        }
      }
    }

    /// <summary>
    /// Adds a Property to the Location
    /// </summary>
    /// <param name="faultzone_dataset">FaultZone Dataset</param>
    /// <param name="faultzone_row_index">Row of info needed</param>
    /// <param name="xml_mapper_dataset">XML Mapper</param>
    private static void AddPropertyToLocation(DataSet faultzone_dataset, int faultzone_row_index, DataSet xml_mapper_dataset, 
      PLDSDataClass.Dashboard dashboard_object, DataRow[] tag_datarow_array, ref bool incomplete_data)
    {
      //What belmemex_mloc_base_type_id is this?  (meaning what is the underlying measurement we are propertying to?)
      string mloc_base_type = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["belmemex_mloc_base_type_id"].ToString();

      //Get the meas types from the mapping XML
      DataRow[] thisRows;
      thisRows = xml_mapper_dataset.Tables["measurement_location_type"].Select("belmemex_mloc_type_id = '" + mloc_base_type + "'");

      AddMeasurementLocation(faultzone_dataset, dashboard_object, faultzone_row_index, xml_mapper_dataset, tag_datarow_array, ref incomplete_data);
    }

    /// <summary>
    /// Adds a Measurement to the Requested location
    /// </summary>
    /// <param name="faultzone_dataset"></param>
    /// <param name="faultzone_row_index"></param>
    /// <param name="xml_mapper_dataset"></param>
    /// <param name="m_loc_type_id"></param>
    /// <param name="single_data_measurement"></param>
    private static void AddMeasurementToLocation(DataSet faultzone_dataset, int faultzone_row_index, DataSet xml_mapper_dataset, string m_loc_type_id, PLDSDataClass.SingleDataMeasurement single_data_measurement, DataRow[] tag_datarow_array)
    {
      //Dev Units             
      string meas_loc_UUID = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["meas_loc_UUID"].ToString();
      single_data_measurement.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

      //Need this for UOM BITS coming out soon ish! (3/27/18) eeeeeeee! :)
      var uomDevTypeCode = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["eu_type_code"].ToString();
      var uomDevSite = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["eu_db_site"].ToString();
      var uomDevId = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["eu_db_id"].ToString();

      DataRow[] thisUOMRow = xml_mapper_dataset.Tables["UOM"].Select("eu_type_code = '" + uomDevTypeCode + "' And eu_db_site = '" + uomDevSite + "' And eu_db_id = '" + uomDevId + "'");

      //Recorded (time)
      single_data_measurement.recorded.dateTime = fixTrailingZeroesAndAddZ(faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["TestDate"].ToString());

      //Data (with value) Pulling data VALUE only for reasons explained in above if statement
      single_data_measurement.UUID = tag_datarow_array[0]["UUID"].ToString();

      PLDSDataClass.ValueContent valueContent;

      //BELMEMEX Hardcoded
      //We know that type 1,2,3 are numeric, string, boolean. We need to use proper cast in here
      //So if String Then we return a String, if boolean we return a boolean, etc.
      //UPDATE! - This has been changed, don't need any of this stuff. It can be straight values.
      //          CCOM is saying they are not using this right now. So use straight values.
      //          String
      string belmemexType = tag_datarow_array[0]["lc_status"].ToString();
      // The tag's lc_status is checked first. Values 1 and 2 are sent as text and 3 as a boolean;
      // only otherwise does the unit type code decide.
      if (belmemexType.Equals("1") || belmemexType.Equals("2"))
      {
        //Get the value then cast it as a string.
        string val = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["Value"].ToString();
        valueContent = new PLDSDataClass.ValueContent(val);

      }
      //Boolean
      else if (belmemexType.Equals("3"))
      {
        string val = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["Value"].ToString();
        // Any value other than "true" (case-insensitive), including an empty one, becomes false.
        bool boolval = val.ToLower().Equals("true");
        valueContent = new PLDSDataClass.ValueContent(boolval);
      }

      //This needs more talked about. Basically the Arbitrary Down Selection can change the BELMEMEX Type. Think Partial Discharge
      //Was a scalar but tipped to a string. So we use the XML Mapper.. since we have the EU Type Code (because yada yada)
      //Dev says is a ADS we check the Value being sent and act accordingly:
      //How do I know?
      //Hz (Hertz) unit dev unit = 248
      //dBm (Decibel-Milliwats) = 247
      //NEW 2/27/2018
      //Recategorization > integer
      //Alarm Stuffs coming out absdev
      else if (uomDevTypeCode.Equals("247") || uomDevTypeCode.Equals("248"))
      {
        //So we need to cast this value into a float...get it?  We get a string we cast it into a float
        //THEN it is safe to send it back out into the wild.
        //WHY?  This is a hold over from us passing values into a ValueContent.SetNumeric which only takes SINGLES not strings
        //YEAH!  Have fun with it!
        dynamic val = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["Value"].ToString();
        // If the value does not parse, it stays a string and is passed on as text.
        try { val = float.Parse(val); }
        catch (Exception) { }

        valueContent = new PLDSDataClass.ValueContent(val);
      }
      //Float
      else if (uomDevTypeCode.Equals("1") || uomDevTypeCode.Equals("2")) //NEW - type code 2 Integers are floats
      {
        //Get the value..see above method.      
        dynamic val = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["Value"].ToString();
        //Adding a Type Check because CCOM changed from float to string representation.
        try { val = float.Parse(val); }
        catch (Exception) { }

        valueContent = new PLDSDataClass.ValueContent();
        // val may still be a string when the parse fails. Which AddNumeric overload is used is
        // decided at run time from its type.
        valueContent.AddNumeric(val);
      }
      //CCOM Measure Type (This is a wrapper for a more complex object BELMEMEX will never see this b/c we understand our data types in other ways)
      //NUMERIC
      else
      {
        //Add it as a CCOMMeasure Device..holds a UUID.
        PLDSDataClass.CCOMMeasureFZ measurer = new PLDSDataClass.CCOMMeasureFZ();
        PLDSDataClass.DashboardType unit = new PLDSDataClass.DashboardType();
        measurer.unitOfMeasure = unit;
        valueContent = new PLDSDataClass.ValueContent(measurer);

        //SABS is set because as you can see from above the CCOM SET IS actually expecting a Float...BUT iii!  This value could come from another source
        //that does NOT Derive from IUOMPDMA!  So be it's a string you DIE!
        try
        {
          float ficolad;
          string toBeDone = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["Value"].ToString();
          // A numeric value is stored on the measure object. Any other value replaces the whole
          // ValueContent with plain text, but the unit below is still filled on the measure that
          // is no longer used.
          if (float.TryParse(toBeDone, out ficolad))
          {
            measurer.setFloatValue(ficolad);
          }
          else
          {
            valueContent = new PLDSDataClass.ValueContent(toBeDone);
          }
        }
        catch (Exception)
        {
          //No.. we ate it!
        }

        //As you can see we need some information from the Dev Unit around here for this CCOM Style Type..thought you were done..
        unit.UUID = thisUOMRow.FirstOrDefault()["UUID"].ToString();
        unit.infoSource.UUID = thisUOMRow.FirstOrDefault()["infoSource"].ToString();
        unit.shortName.text = thisUOMRow.FirstOrDefault()["shortName"].ToString();
      }
      //Set data
      single_data_measurement.data = valueContent;
    }

    /// <summary>
    /// Adds a SubZone to the Dashboard
    /// </summary>
    /// <param name="faultzone_dataset"></param>
    /// <param name="faultzone_row_index"></param>
    /// <param name="dashboard_object"></param>
    private static PLDSDataClass.Dashboard AddFaultZoneSubZone(DataSet faultzone_dataset, PLDSDataClass.Dashboard dashboard_object, PLDSDataClass.Dashboard subzone_dashboard, int faultzone_row_index, DataRow[] type_datarow)
    {
      //Dig out info for dashboard type
      PLDSDataClass.DashboardAssociation dashboardAssociation = new PLDSDataClass.DashboardAssociation();

      // The subzone_dashboard argument is always replaced; the new instance is what the caller
      // must keep.
      subzone_dashboard = new PLDSDataClass.Dashboard();
      PLDSDataClass.DashboardType dashboardType = new PLDSDataClass.DashboardType();
                                
      // type_datarow comes from a lookup on SubZone_id and throws when the mapping has no row for
      // it.
      dashboardType.UUID = type_datarow.FirstOrDefault()["UUID"].ToString();
      dashboardType.shortName.text = type_datarow.FirstOrDefault()["shortName"].ToString();

      subzone_dashboard.shortName.text = faultzone_dataset.Tables["Details"].Rows[faultzone_row_index]["SubZone"].ToString();
      subzone_dashboard.dashboardAssociations = null;

      //Factory Measurements do not get a measurement location so the rule for nulls has to happen at a higher level.
      //THE CALLING FUNCTION MUST CHECK THIS.
      subzone_dashboard.type = dashboardType;
      dashboardAssociation.dashboard = subzone_dashboard;
      dashboard_object.dashboardAssociations.Add(dashboardAssociation);
      // The last-used subzone is tracked by display name, not id, so the next Details row is
      // matched on the SubZone text.
      _lastUsedSubZone = subzone_dashboard.shortName.text;
      return subzone_dashboard;
    }

    /// <summary>
    /// Adds a Health assessment to a appened structure
    /// </summary>
    /// <param name="health_assessment_dataset">Dataset Health Assessment</param>
    /// <param name="health_assessment_holder">appended structure</param>
    /// <param name="assessed_datatime">Assessed Time</param>
    public void addHealthAssessment(DataSet health_assessment_dataset, dynamic health_assessment_holder, string assessed_datatime)
    {
      PLDSDataClass.HealthAssessmentDTO healthAssessment = new PLDSDataClass.HealthAssessmentDTO();
      DataRow dataSet_Row = health_assessment_dataset.Tables["asset_health"].Rows[0];

      // A null health UUID means the asset has no assessment. In that case an "Undetermined" level
      // of 0 is reported, stamped with the request time.
      if (dataSet_Row["UUID"].GetType().FullName != "System.DBNull")
      {
        string dateTimeWith7decimal = "yyyy-MM-ddTHH:mm:ss.fffffff";
        PLDSDataClass.HealthLevelType healthLevelType = new PLDSDataClass.HealthLevelType();
        healthAssessment.healthLevelType = healthLevelType;

        DateTime temp;//2018-04-17 10:36:10.4200000Z

        try
        {
          temp = DateTime.Parse(dataSet_Row["gmt_assessment"].ToString());
          healthAssessment.assessed.dateTime = temp.ToString(dateTimeWith7decimal);
          healthAssessment.assessed.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.assessed.dateTime);
        }
        catch (FormatException) //Bad Formatting in Database..need to fix
        {                       //2018-04-17 104958521001
          string temp1 = dataSet_Row["gmt_assessment"].ToString();
          temp1 = fixBadFormattingInDatabase(temp1);
          temp = DateTime.Parse(temp1);

          healthAssessment.assessed.dateTime = temp.ToString(dateTimeWith7decimal);
          healthAssessment.assessed.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.assessed.dateTime);
        }

        try
        {
          temp = DateTime.Parse(dataSet_Row["gmt_created"].ToString());
          healthAssessment.created.dateTime = temp.ToString(dateTimeWith7decimal);
          healthAssessment.created.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.created.dateTime);
        }
        catch (FormatException) //Bad Formatting in Database..need to fix
        {                       //2018-04-17 104958521001
          string temp1 = dataSet_Row["gmt_created"].ToString();
          temp1 = fixBadFormattingInDatabase(temp1);
          temp = DateTime.Parse(temp1);

          healthAssessment.created.dateTime = temp.ToString(dateTimeWith7decimal);
          healthAssessment.created.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.created.dateTime);
        }


        // Same 0–100 to fraction conversion as for the fault zones, for example 42 becomes 0.42.
        healthAssessment.healthLevelPrecise.numeric = (float.Parse(dataSet_Row["health_scale"].ToString()) / 100).ToString("0.##");
        healthAssessment.shortName.text = "Asset Condition Assessment";
        healthAssessment.UUID = dataSet_Row["UUID"].ToString();

        healthLevelType = new PLDSDataClass.HealthLevelType();
        healthLevelType.healthScale.numeric = dataSet_Row["health_scale"].ToString();
        healthLevelType.shortName.text = dataSet_Row["health_level_type_short_name"].ToString();
        healthLevelType.UUID = dataSet_Row["health_level_type_UUID"].ToString();
        healthAssessment.healthLevelType = healthLevelType;

        //Add
        health_assessment_holder.healthAssessment.Add(healthAssessment);
      }
      else //This case when you have no tags..basically the asset is null
      {
        healthAssessment = new PLDSDataClass.HealthAssessmentDTO();

        healthAssessment.UUID = Guid.NewGuid().ToString();
        healthAssessment.shortName.text = "Asset Condition Assessment";
        healthAssessment.assessed.dateTime = assessed_datatime;
        healthAssessment.created.dateTime = assessed_datatime;
        healthAssessment.healthLevelPrecise.numeric = 0.ToString();
        healthAssessment.healthLevelType.UUID = "5E7D550A-207C-418E-AA05-29FEDC19564E";
        healthAssessment.healthLevelType.shortName.text = "Undetermined";
        healthAssessment.healthLevelType.healthScale.numeric = 0.ToString();

        //Add
        health_assessment_holder.healthAssessment.Add(healthAssessment);
      }
    }

    #region "Fix Section"

    //Database time/datetime has a 10 decimal precision. 9/12/2017
    //We can get back a 7 decimal precision b/c its outragous AND stupif, but thats to bad
    //we are still writing to the database in a 7 decimal precision. Need to get milliseconds(absmax)
    //accuracy for REPRODUCING WAVEFORM DATA

    //UPDATE
    //10/18/2018
    //We need to write time to the db in the correct format. The problem with doing .NET time is there is no way to do 10 decimal times like
    //.5000000 or .2343480. So what we need to do is into the db as a string.

    /// <summary>
    /// The database only takes the time in a certain format YYYY-MM-DD HH:MM:SS.ssssssss so
    /// strip out the "Z" and add zeros to the right to make incoming dateTime conform to the DB standard
    /// </summary>
    /// <param name="incoming_date"></param>
    /// <returns></returns>
    public static string fixDateTimeToDatabase(string incoming_date)
    {
      // 29 = 19 characters for "yyyy-MM-dd HH:mm:ss" + 1 for the dot + 10 fraction digits.
      int max_database_date_length = 29;

      if (incoming_date.Contains("Z"))
      {
        //chop off the Z
        incoming_date = incoming_date.Replace("Z", "");
        if (!incoming_date.Contains("."))
        {
          incoming_date = incoming_date + ".";
        }

        //Add on zeros (this is for the database since we are CHOPPING them off when we send back..yeah I said it double dipping)
        if (incoming_date.Length < max_database_date_length)
        {
          // Pads on the right up to 29 characters. For example, "2018-04-17T10:36:10.42" (22
          // chars) gets 7 zeros, giving a 10-digit fraction. A string without "Z" is returned
          // unchanged, and one already 29 or longer is not cut.
          int zeroes_to_add = max_database_date_length - incoming_date.Length;
          for (int i = 0; i < zeroes_to_add; i++)
          {
            incoming_date = incoming_date + "0";
          }
        }
      }

      return incoming_date;
    }

    /// <summary>
    /// Ensures the message code is always 4 digits
    /// </summary>
    /// <param name="incoming_number"></param>
    /// <returns></returns>
    public static string fixMessageCodeNumbers(string incoming_number)
    {
      // Pads on the left, so 1 becomes "0001" and 1016 stays "1016". Longer inputs are returned
      // unchanged.
      while (incoming_number.Length < 4)
      {
        incoming_number = incoming_number.Insert(0, "0");
      }

      return incoming_number;
    }

    /// <summary>
    /// Basically the tests we do in BELMEMEX Day to Day are created at a level of precision beyond the 10 decimal places where CCOM 
    /// strings off the zeroes...so lets strip them off.
    /// </summary>
    /// <param name="incoming_date">Incoming Date.  It MUST end with a Z</param>
    /// <returns>A Date without trailing zeroes</returns>
    public static string fixTrailingZeroesAndAddZ(string incoming_date)
    {
      //Strip off trailing zeroes
      if (incoming_date.EndsWith("0"))
      {
        // Every trailing '0' is trimmed, so "2018-04-17T10:36:10.4200000" becomes
        // "2018-04-17T10:36:10.42". Only the fraction is meant to lose zeros, which holds because
        // the seconds are followed by a fraction in the inputs this receives.
        var trimChar = new[] { '0' };

        incoming_date = incoming_date.TrimEnd(trimChar);
      }

      //Strip off the .
      if (incoming_date.EndsWith("."))
      {
        // Only reached when the trim left a trailing dot, so everything after the seconds field
        // was zeros. Cutting at 19 keeps "yyyy-MM-ddTHH:mm:ss"; this assumes that fixed-width
        // prefix, and a shorter input would throw here.
        incoming_date = incoming_date.Remove(19);
      }

      //Add the Z back on...LOLZ!
      incoming_date = incoming_date + "Z";

      return incoming_date;
    }

    /// <summary>
    /// There seems to be a pattern of bad formatting here and in the database...just gank out the correct fields and preformat it
    /// by converting stupif format to correct format then send it to the place.
    /// </summary>
    /// <param name="incoming_date"></param>
    /// <returns></returns>
    public string fixBadFormattingInDatabase(string incoming_date)
    {
      // Expects a fixed-width value of at least 20 characters, with separators or digits at
      // positions 4, 7, 13, 16 and 19. The characters at 4 and 7 are overwritten in place; at 13,
      // 16 and 19 a digit gets the separator inserted before it, otherwise the character is
      // overwritten. A shorter string throws ArgumentOutOfRangeException, and that
      // escapes the FormatException handler in addHealthAssessment.
      incoming_date = incoming_date.Remove(4, 1).Insert(4, "-");
      incoming_date = incoming_date.Remove(7, 1).Insert(7, "-");
      incoming_date = Char.IsDigit(incoming_date[13]) ? incoming_date.Insert(13, ":") : incoming_date.Remove(13, 1).Insert(13, ":");
      incoming_date = Char.IsDigit(incoming_date[16]) ? incoming_date.Insert(16, ":") : incoming_date.Remove(16, 1).Insert(16, ":");
      incoming_date = Char.IsDigit(incoming_date[19]) ? incoming_date.Insert(19, ".") : incoming_date.Remove(19, 1).Insert(19, ".");

      return incoming_date;
    }
    #endregion "Fix Section"


    /// <summary>
    /// Does quick null and length checks
    /// </summary>
    /// <param name="min_utc">incoming string</param>
    /// <returns>True for errors, false for good</returns>
    private bool checkForBadTime(string min_utc, ref Dictionary<int, string> error_code_and_message)
    {
      DateTime temp;
      string dateTimeWith7decimal = "yyyy-MM-ddTHH:mm:ss.fffffff";

      //Check for Empty string, Null, and works in test case when we have L502 and need to send back a Bad Request
      //This is in here because of the PDL of BELMEMEX is empty return all
      if ((!String.IsNullOrEmpty(min_utc))  &&  (min_utc.Length < 19 || min_utc.Length > 24))
      {
        //BAD REQUEST
        error_code_and_message[400] = "true.";
        return true;
      }

      //Fix the error on the incoming timestamp...Its possible we could get a bad time. So if we can't parse it lets kick back an error message.
      if (!String.IsNullOrEmpty(min_utc))
      {
        try
        {
          // This parse only checks the value. The reformatted min_utc is local to this method and
          // does not reach the caller.
          temp = DateTime.Parse(min_utc);
          min_utc = temp.ToString(dateTimeWith7decimal);
        }
        catch (Exception)
        {
          error_code_and_message[400] = "true.";
          return true;
        }
      }

      return false;
    }

    /// <summary>
    /// Fixs the output up to be empty and at least correct when a problem happens
    /// </summary>
    /// <param name="dto_root"></param>
    /// <param name="ccom_api_message"></param>
    /// <returns></returns>
    private static string SendBackEmptyFZ(PLDSDataClass.dashboardAssetbaseDTORoot dto_root, PLDSDataClass.CCOMAPIMessage ccom_api_message)
    {
      dto_root.getAssetDashboards.CCOMData.asset = null;

      ccom_api_message.messageCode = 1.ToString();
      ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
      ccom_api_message.success = "1";
      ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
      ccom_api_message.messageText = "Success";
      ccom_api_message.rowCount = "0";

      string fz_return = Newtonsoft.Json.JsonConvert.SerializeObject(dto_root);

      return fz_return;
    }

    /// <summary>
    /// Fixs the errors that happen when the asset is not good
    /// </summary>
    /// <param name="dto_root"></param>
    /// <param name="ccom_api_message"></param>
    /// <returns></returns>
    private static string SendBackEmptyFZList(PLDSDataClass.CCOMFaultZoneDTORoot dto_root, PLDSDataClass.CCOMAPIMessage ccom_api_message)
    {
      dto_root.getAssetsWithMeasurementEvents.CCOMData.assets = null;

      ccom_api_message.messageCode = 1.ToString();
      ccom_api_message.messageCode = fixMessageCodeNumbers(ccom_api_message.messageCode);
      ccom_api_message.success = "1";
      ccom_api_message.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
      ccom_api_message.messageText = "Success";
      ccom_api_message.rowCount = "0";

      string fz_return = Newtonsoft.Json.JsonConvert.SerializeObject(dto_root);

      return fz_return;
    }

    /// <summary>
    /// Checks to see if this Asset has cached data we can use
    /// CACHE CHECK CALL
    /// </summary>
    /// <param name="asset_uuid"></param>
    /// <param name="asset_org_site"></param>
    private void CheckIfCanUseCached(string asset_uuid, string asset_org_site, DataSet asset_info_dataset)
    {
      dynamic myObj = _PL.Test;
      // The result is read for the recorded times, but t and nt are never used outside this
      // method.
      myObj = myObj.getLastTestEvents(asset_org_site, asset_uuid);

      //If this isn't empty then we have info on this asset... check for date times!
      if (myObj != null)
      {
        string t = "";
        string nt = "";
        foreach (var oneObj in myObj.oMeasurement)
        {
          if (oneObj.oTechClassType.TechClassID == "1")
          {
            t = oneObj.Recorded;
          }
          else
          {
            nt = oneObj.Recorded;
          }
        }
      }
    }

    #endregion "Helper Sections"

    #endregion "Local Section"
  }
}
