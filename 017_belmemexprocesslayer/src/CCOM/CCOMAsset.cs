namespace belmemex.processlayer.CCOM
{
  using ProcessLayerDef.DTOs;
  using System;
  using System.Collections.Generic;
  using System.Data;
  using util;

  public class CCOMAsset
  {  
    #region Fields
    /// <summary>
    /// Data layer object, used only through dynamic member access (connectToken.isWebServices,
    /// getCComAssetHealthByAsset) or passed by ref to runAPICall, so a missing member shows up only
    /// at run time.
    /// </summary>
    private object _pdl;
    private object ui;
    /// <summary>
    /// Upper bound on the row count reported by the data layer; a count above it makes the local
    /// path answer with message code 0003 and "Data Limit Exceeded" instead of building assets.
    /// </summary>
    int maxRowCountAcceptable = 5000;
    /// <summary>
    /// Validation results written by checkForBadRequest; every problem is stored under key 400, so
    /// several problems collapse into one entry. It is replaced with a fresh dictionary at the
    /// start of each local request.
    /// </summary>
    Dictionary<int,string> errorCodeAndMessage = new Dictionary<int, string>();
    #endregion

    #region Methods

    #region setUIRef(ref object ui)
    public void setUIRef(ref object ui)
    {
      this.ui = ui;
    }
    #endregion

    #region setPDoRef(ref object pdl)
    public void setPDoRef(ref object pdl)
    {
      _pdl = pdl;
    }
    #endregion

    #region getCCOMAsset(string asset_uuid, string last_n_data = null, string max_gmt = "", string min_gmt = "", string count_only = null)
    /// <summary>
    /// The source is chosen by the data layer's connectToken.isWebServices flag. The web-service
    /// branch uses only asset_uuid, to build the URL, and returns a deserialized
    /// AssetHealthAssessmentRootDTO. The local branch receives all the filters and returns a JSON
    /// string, or the error dictionary when validation fails.
    /// </summary>
    public object getCCOMAsset(string asset_uuid, string last_n_data = null, string max_gmt = "", string min_gmt = "", string count_only = null)
    {
      object returnObject;

      try
      {
        returnObject = new AssetHealthAssessmentRootDTO();
        if (((dynamic)_pdl).connectToken.isWebServices)
        {
          int reqTypeId = 1;
          string reqUrl = "ccom/4.1/assets/" + asset_uuid + "/healthassessments";
          webAPIInterfaces wai = new webAPIInterfaces();
          string jsonText = wai.runAPICall(ref _pdl, reqTypeId, reqUrl);
          returnObject = Newtonsoft.Json.JsonConvert.DeserializeObject<AssetHealthAssessmentRootDTO>(jsonText);
        }
        else
        {
          returnObject = getCCOMAsset_local(asset_uuid, last_n_data, max_gmt, min_gmt, count_only);
        }
      }
      catch (Exception)
      {
        throw;
      }

      return returnObject;
    }
    #endregion

    #region getCCOMAsset_local(string asset_uuid, string last_n_data_string = null, string max_gmt = "", string min_gmt = "", string count_only_string = null)
    /// <summary>
    /// Returns either the errorCodeAndMessage dictionary, when checkForBadRequest finds a problem,
    /// or a JSON string. Any other failure inside the main try becomes an APIMessage with success
    /// "0", so callers get a response body instead of an exception.
    /// </summary>
    public object getCCOMAsset_local(string asset_uuid, string last_n_data_string = null,
                                      string max_gmt = "", string min_gmt = "", string count_only_string = null)
    {
      AssetHealthAssessmentRootDTO returnObject = new AssetHealthAssessmentRootDTO();
      CCOMAPIMessage tempAPIMessage = new CCOMAPIMessage();
      DataSet ds = new DataSet();
      HealthAssetDTO currentHealthAsset = new HealthAssetDTO();
      HealthAssessmentDTO healthAssessment = new HealthAssessmentDTO();
      HealthLevelType healthLevelType = new HealthLevelType();
      Entity tempEntity;
      DateTime parsedDate;
      string lastAssetUUID = "";
      // Filled by the data layer through the ref argument with the row count as a string. It stays
      // empty until that call, which is why every reporting path substitutes "0" for empty.
      string count_only = "";
      // Set when any single row throws while being converted; that row is abandoned and the final
      // message becomes code 1016 "Incomplete Data" instead of success.
      bool assetUUIDAlwaysEqualsAVoyage = false;
      // Makes sure the "User Asset ID" property is added at most once per request, from the first
      // row whose asset_lc_user_as_tag is not null.
      bool userIDProperty = false;
      bool maxUTCAndMinUTCShouldBeConsidered = false;
      bool countOnly = false;
      int last_n_data = 0;
      string full_time_formatter = "yyyy-MM-ddTHH:mm:ss.fffffff";

      errorCodeAndMessage = new Dictionary<int, string>();
      // count_only_string is passed by ref because validation rewrites it: "true" in any case
      // becomes "True" and "false" becomes "false", which the countOnly test below relies on. The
      // time and last-N strings are only checked; their parsed forms are not passed back.
      checkForBadRequest(min_gmt, max_gmt, full_time_formatter, last_n_data_string, ref count_only_string);

      if (errorCodeAndMessage.Count != 0)
      {
        return errorCodeAndMessage;
      }

      try
      {
        #region filters

        // Filters added here are echoed in the response so the caller can see which query options
        // applied; if none are added, the collection is replaced with null.
        SortedList<string, string> tempFilters = returnObject.getAssetAssessments.parameter.filters;

        // "0" is treated like no value, so the data layer gets last_n_data 0. Validation has
        // already returned early for negative or non-numeric text, so int.Parse here only sees
        // non-negative integers.
        if (last_n_data_string != "0" && last_n_data_string != null)
        {
          tempFilters.Add("LastNData", last_n_data_string);
          last_n_data = int.Parse(last_n_data_string);
        }

        if (max_gmt != "" && max_gmt != null)
        {
          // The caller's original text is recorded as the filter; the data layer receives the form
          // converted by fixDateTimeToDatabase.
          tempFilters.Add("maxutc", max_gmt);
          max_gmt = fixDateTimeToDatabase(max_gmt);
          // Either bound turns on row skipping, so rows with a null gmt_assessment are left out of
          // a time-bounded answer.
          maxUTCAndMinUTCShouldBeConsidered = true;
        }
        if (min_gmt != "" && min_gmt != null)
        {
          tempFilters.Add("minutc", min_gmt);
          min_gmt = fixDateTimeToDatabase(min_gmt);
          maxUTCAndMinUTCShouldBeConsidered = true;
        }
        // After normalization a present value is either "True" or "false", so this is true only
        // for a case-insensitive "true".
        if (count_only_string != "false" && count_only_string != null)
        {
          tempFilters.Add("countOnly", count_only_string);
          countOnly = true;
        }

        //cleanup
        if (tempFilters.Count == 0)
        {
          returnObject.getAssetAssessments.parameter.filters = null;
        }
        #endregion

        tempEntity = new Entity(true);
        tempEntity.asset.UUID = asset_uuid;

        returnObject.getAssetAssessments.parameter.addEntity(tempEntity);

        // A bound that was not given is passed through as it came in, empty or null.
        ds = ((dynamic)_pdl).getCComAssetHealthByAsset(asset_uuid, min_gmt, max_gmt, last_n_data, countOnly, ref count_only);
        //at this point count_only is what whould be returned as the row count.

        if (ds == null)
        {
          throw new Exception("Data Source Not Available");
        }
        // In count-only mode no rows are read; the response carries just the count, and assets is
        // set to null.
        if (countOnly)
        {
          tempAPIMessage.messageCode = 1.ToString();
          tempAPIMessage.messageCode = fixMessageCodeNumbers(tempAPIMessage.messageCode);
          tempAPIMessage.success = "1";
          tempAPIMessage.messageText = "Success";
          if (count_only == "")
          {
            count_only = "0";
          }
          tempAPIMessage.rowCount = count_only;
          returnObject.getAssetAssessments.APIMessage = tempAPIMessage;
          returnObject.getAssetAssessments.CCOMData.assets = null;
        }
        else
        {

          if (ds != null)
          {
            // An empty count makes int.Parse throw a FormatException, which the outer catch
            // reports as code 0002 "Undefined Problems". Example: a count of "5001" exceeds the
            // 5000 limit and gives code 0003.
            if (int.Parse(count_only) > maxRowCountAcceptable)
            {
              throw new Exception("Data Limit Exceeded");
            }
            ds.Tables["asset_health"].DefaultView.Sort = "asset_UUID";
            foreach (DataRow tempDataRow in ds.Tables["asset_health"].Rows)
            {
              try
              {
                if (maxUTCAndMinUTCShouldBeConsidered)
                {
                  if (isSkipping(tempDataRow))
                  {
                    continue;
                  }
                }

                // Rows are grouped by asset_UUID. A change of UUID starts a new HealthAssetDTO,
                // and rows with the same UUID as the previous row add assessments to the current
                // one. Before switching, an empty properties list on the previous asset is set to
                // null.
                if (!lastAssetUUID.Equals(tempDataRow["asset_UUID"].ToString()))
                {
                  if (currentHealthAsset.properties.Count == 0)
                  {
                    currentHealthAsset.properties = null;
                  }

                  currentHealthAsset = new HealthAssetDTO();
                  currentHealthAsset.UUID = tempDataRow["asset_UUID"].ToString();
                  currentHealthAsset.shortName.text = tempDataRow["asset_user_tag_ident"].ToString();
                  lastAssetUUID = currentHealthAsset.UUID;
                }

                // A null assessment UUID in the row means the asset has no stored assessment, and
                // the else branch adds a placeholder instead.
                if (tempDataRow["UUID"].GetType().FullName != "System.DBNull")
                {
                  #region Adding a Health Assessment
                  healthAssessment = new HealthAssessmentDTO();
                  try
                  {
                    // The parsed value is written with seven fraction digits, then
                    // fixTrailingZeroesAndAddZ trims it to the shortest fraction and adds Z.
                    parsedDate = DateTime.Parse(tempDataRow["gmt_assessment"].ToString());
                    healthAssessment.assessed.dateTime = parsedDate.ToString(full_time_formatter);
                    healthAssessment.assessed.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.assessed.dateTime);
                  }
                  catch (FormatException)
                  {
                    //only BELMEMEX SQL2008 database will have this problem.
                    string bad_formatted_date = tempDataRow["gmt_assessment"].ToString();
                    // Separators are rewritten at fixed positions and parsing is retried; if that
                    // still fails, the exception reaches the per-row catch and marks the response
                    // as incomplete.
                    bad_formatted_date = fixBadFormattingInDatabase(bad_formatted_date);
                    parsedDate = DateTime.Parse(bad_formatted_date);
                    healthAssessment.assessed.dateTime = parsedDate.ToString(full_time_formatter);
                    healthAssessment.assessed.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.assessed.dateTime);
                  }

                  try
                  {
                    parsedDate = DateTime.Parse(tempDataRow["gmt_created"].ToString());
                    healthAssessment.created.dateTime = parsedDate.ToString(full_time_formatter);
                    healthAssessment.created.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.created.dateTime);
                  }
                  catch (FormatException)
                  {
                    //only BELMEMEX SQL2008 database will have this problem.
                    string bad_formatted_date = tempDataRow["gmt_assessment"].ToString();
                    bad_formatted_date = fixBadFormattingInDatabase(bad_formatted_date);
                    parsedDate = DateTime.Parse(bad_formatted_date);
                    healthAssessment.created.dateTime = parsedDate.ToString(full_time_formatter);
                    healthAssessment.created.dateTime = fixTrailingZeroesAndAddZ(healthAssessment.assessed.dateTime); //assessed because it's not in the DB, yet.
                  }

                  // health_scale is read as a percentage: 85 gives "0.85", 100 gives "1" and 0
                  // gives "0", since "0.##" drops trailing zeros. A non-numeric value throws and
                  // is handled by the per-row catch.
                  healthAssessment.healthLevelPrecise.numeric = ((float.Parse(tempDataRow["health_scale"].ToString()) / 100.00f).ToString("0.##"));
                  healthAssessment.shortName.text = "Asset Condition Assessment";
                  healthAssessment.UUID = tempDataRow["UUID"].ToString();

                  healthLevelType = new HealthLevelType();
                  healthLevelType.healthScale.numeric = tempDataRow["health_scale"].ToString();
                  healthLevelType.shortName.text = tempDataRow["health_level_type_short_name"].ToString();
                  healthLevelType.UUID = tempDataRow["health_level_type_UUID"].ToString();

                  healthAssessment.healthLevelType = healthLevelType;
                  currentHealthAsset.healthAssessments.Add(healthAssessment);
                  #endregion
                }
                else
                {
                  #region Adding a Null Health Assessment
                  // Placeholder assessment with a new GUID each time, so it differs between calls,
                  // null dates, level 0 and a fixed level type named "Undetermined".
                  healthAssessment = new HealthAssessmentDTO();
                  healthAssessment.UUID = Guid.NewGuid().ToString();
                  healthAssessment.shortName.text = "Asset Condition Assessment";

                  healthAssessment.assessed = null;
                  healthAssessment.created = null;
                  healthAssessment.healthLevelPrecise.numeric = "0";

                  healthAssessment.healthLevelType.UUID = "5E7D550A-207C-418E-AA05-29FEDC19564E";
                  healthAssessment.healthLevelType.shortName.text = "Undetermined";
                  healthAssessment.healthLevelType.healthScale.numeric = "0";

                  currentHealthAsset.healthAssessments.Add(healthAssessment);
                  #endregion
                }

                if (userIDProperty.Equals(false))
                {
                  if (tempDataRow["asset_lc_user_as_tag"].GetType().FullName != "System.DBNull")
                  {
                    CCOMProperties property = new CCOMProperties();
                    property.shortName.text = "User Asset ID";
                    property.UUID = Guid.NewGuid().ToString();
                    property.valueContent = new ValueContent(tempDataRow["asset_lc_user_as_tag"].ToString());
                    userIDProperty = true;

                    currentHealthAsset.properties.Add(property);
                  }
                }
              }
              catch (Exception)
              {
                // A failure in one row is absorbed here so the remaining rows are still processed;
                // the flag changes only the final message.
                assetUUIDAlwaysEqualsAVoyage = true;
              }
            }

            // Repeats the empty-properties check for the asset that is current when the loop ends.
            if (currentHealthAsset.properties.Count == 0)
            {
              currentHealthAsset.properties = null;
            }
            // A zero count gives a null assets list. An asset with no assessments also clears it,
            // even when the count is positive.
            if (int.Parse(count_only) > 0)
            {
              returnObject.getAssetAssessments.CCOMData.add(currentHealthAsset);
            }
            else
            {
              returnObject.getAssetAssessments.CCOMData.assets = null;
            }
            if (currentHealthAsset.healthAssessments.Count == 0)
            {
              returnObject.getAssetAssessments.CCOMData.assets = null;
            }

            // Success defaults are code "0001", success "1" and a fixed infoSource UUID; the 1016
            // branch below overrides them.
            tempAPIMessage.messageCode = 1.ToString();
            tempAPIMessage.messageCode = fixMessageCodeNumbers(tempAPIMessage.messageCode);
            tempAPIMessage.success = "1";
            tempAPIMessage.messageText = "Success";
            tempAPIMessage.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";

            if (assetUUIDAlwaysEqualsAVoyage)
            {
              tempAPIMessage.messageCode = 1016.ToString();
              tempAPIMessage.messageCode = fixMessageCodeNumbers(tempAPIMessage.messageCode);
              tempAPIMessage.success = "0";
              tempAPIMessage.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
              tempAPIMessage.messageText = "Incomplete Data";
            }

            if (count_only == "")
            {
              count_only = "0";
            }
            tempAPIMessage.rowCount = count_only;
            returnObject.getAssetAssessments.APIMessage = tempAPIMessage;
          }
        }

      }
      catch (Exception ex)
      {
        // A fresh message replaces any partly filled one, so no success fields carry into the
        // error response.
        tempAPIMessage = new CCOMAPIMessage();

        tempAPIMessage.success = "0";
        if (count_only == "")
        {
          count_only = "0";
        }
        tempAPIMessage.rowCount = count_only;

        // The branch is chosen by the exception message. Exactly "Data Limit Exceeded" gives code
        // 0003. A message containing "Data Source Not Available" gives 0002 with the same
        // infoSource. Anything else gives 0002 "Undefined Problems" with a different infoSource
        // UUID.
        if (ex.Message.Equals("Data Limit Exceeded"))
        {
          tempAPIMessage.messageCode = 3.ToString();
          tempAPIMessage.messageCode = fixMessageCodeNumbers(tempAPIMessage.messageCode);
          tempAPIMessage.infoSource.UUID = "cf3f3a8a-1e42-4f15-9288-9cf2241e163d";
          tempAPIMessage.messageText = ex.Message;
        }
        else if (ex.Message.Contains("Data Source Not Available"))
        {
          tempAPIMessage.messageCode = 2.ToString();
          tempAPIMessage.messageCode = fixMessageCodeNumbers(tempAPIMessage.messageCode);
          tempAPIMessage.infoSource.UUID = "cf3f3a8a-1e42-4f15-9288-9cf2241e163d";
          tempAPIMessage.messageText = ex.Message;
        }
        else
        {
          tempAPIMessage.messageCode = 2.ToString();
          tempAPIMessage.messageCode = fixMessageCodeNumbers(tempAPIMessage.messageCode);
          tempAPIMessage.infoSource.UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
          tempAPIMessage.messageText = "Undefined Problems";
        }

        returnObject.getAssetAssessments.CCOMData.assets = null;
        returnObject.getAssetAssessments.APIMessage = tempAPIMessage;

      }
      string response = Newtonsoft.Json.JsonConvert.SerializeObject(returnObject);
      // A fixed marker text is replaced with "@@type" wherever it appears in the serialized JSON,
      // including inside values.
      response = response.Replace("KylesDeclaredTypeName8", "@@type");

      return response;
    }
    #endregion

    #region fixDateTimeToDatabase(string incoming_date)
    /// <summary>
    /// Only Z-suffixed input is changed: the Z is dropped, a dot is added when there is no
    /// fraction, and zeros are appended up to 29 characters. For example, a 20-character value
    /// with Z becomes 19 characters, a dot and 9 zeros.
    /// Input without Z is returned unchanged.
    /// </summary>
    public string fixDateTimeToDatabase(string incoming_date)
    {
      //first, we need to deal with the last number/zero so we return the accurate amount of zeroes
      int total_possible_digits = 29;
      int delta;

      // Example: a 24-character value with three fraction digits and Z drops to 23 characters and
      // gets 6 zeros, reaching 29: 19 date-time characters, a dot and 9 digits. Replace removes
      // every Z, not only a trailing one, and input already 29 or more characters long gets no
      // zeros.
      if (incoming_date.Contains("Z"))
      {
        incoming_date = incoming_date.Replace("Z", "");
        if (!incoming_date.Contains("."))
        {
          incoming_date = incoming_date + ".";
        }

        if (incoming_date.Length < total_possible_digits)
        {
          delta = total_possible_digits - incoming_date.Length;

          for (int x = 0; x < delta; x++)
          {
            incoming_date = incoming_date + "0";
          }
        }
      }

      delta = incoming_date.Length;

      return incoming_date;
    }
    #endregion

    #region isSkipping(DataRow incoming_datarow)
    /// <summary>
    /// Returns true only when gmt_assessment is database null; the loop calls it only when a time
    /// bound was given.
    /// </summary>
    private bool isSkipping(DataRow incoming_datarow)
    {
      if (incoming_datarow["gmt_assessment"].GetType().FullName == "System.DBNull")
      {
        return true;
      }
      return false;
    }
    #endregion

    #region fixTrailingZeroesAndAddZ(string incoming_date)
    /// <summary>
    /// Expects the 27-character "yyyy-MM-ddTHH:mm:ss.fffffff" form. Trailing zeros are trimmed, and
    /// if the whole fraction was zeros, the leftover dot is cut by keeping the first 19 characters.
    /// Example: a fraction of 1200000 ends as ".12Z", and a fraction of 0000000 leaves 19
    /// characters plus Z.
    /// </summary>
    public string fixTrailingZeroesAndAddZ(string incoming_date)
    {
      if (incoming_date.EndsWith("Z"))
      {
        incoming_date = incoming_date.Replace("Z", "");
      }
      if (incoming_date.EndsWith("0"))
      {
        incoming_date = incoming_date.TrimEnd('0');
      }
      if (incoming_date.EndsWith("."))
      {
        incoming_date = incoming_date.Remove(19);
      }

      //Adding a Z here, because we pulll our date format from the DateTime after it's been parsed from the JSON ...
      incoming_date = incoming_date + "Z";
      return incoming_date;
    }
    #endregion

    #region fixBadFormattingInDatabase(string incoming_date)
    /// <summary>
    /// Rewrites a date-time at fixed character positions. Indexes 4 and 7 become "-". At 13, 16 and
    /// 19, a digit gets a separator inserted before it, while any other character is replaced.
    /// Example: "YYYY/MM/DD HH.mm.ss,fff" becomes "YYYY-MM-DD HH:mm:ss.fff". A string too short to
    /// have index 19 throws.
    /// </summary>
    public string fixBadFormattingInDatabase(string incoming_date)
    {
      //only for MSSQL Use 
      incoming_date = incoming_date.Remove(4, 1).Insert(4, "-");
      incoming_date = incoming_date.Remove(7, 1).Insert(7, "-");
      incoming_date = Char.IsDigit(incoming_date[13]) ? incoming_date.Insert(13, ":") : incoming_date.Remove(13, 1).Insert(13, ":");
      incoming_date = Char.IsDigit(incoming_date[16]) ? incoming_date.Insert(16, ":") : incoming_date.Remove(16, 1).Insert(16, ":");
      incoming_date = Char.IsDigit(incoming_date[19]) ? incoming_date.Insert(19, ".") : incoming_date.Remove(19, 1).Insert(19, ".");

      return incoming_date;
    }
    #endregion

    #region checkForBadRequest(min_utc, max_utc, full_time_formatter, last_n_data_string)
    /// <summary>
    /// Checks each supplied input and records problems under key 400 in errorCodeAndMessage instead
    /// of returning a result. Time bounds must be 19 to 24 characters and parse with
    /// DateTime.Parse. last_n_data must be null or a non-negative integer, so an empty string is
    /// rejected. count_only must be "true" or "false" in any case.
    /// </summary>
    public void checkForBadRequest(string min_utc, string max_utc, string full_time_formatter,
                                    string last_n_data, ref string count_only)
    {// Actually parse so we don't assume ...
      try
      {
        if (max_utc != "" && max_utc != null)
        {
          // 19 characters is the bare "yyyy-MM-ddTHH:mm:ss" form, and 24 fits three fraction
          // digits plus Z; a length outside 19..24 is rejected even if it would parse.
          if (max_utc.Length < 19 || max_utc.Length > 24)
          {
            errorCodeAndMessage[400] = "true.";
          }
        }

        if (max_utc != "" && max_utc != null)
        {
          try
          {
            // Only the parse outcome matters here; the reformatted string is discarded when the
            // method returns.
            max_utc = DateTime.Parse(max_utc).ToString(full_time_formatter);
          }
          catch (Exception)
          {
            errorCodeAndMessage[400] = "true.";
          }
        }

        if (min_utc != "" && min_utc != null)
        {
          if (min_utc.Length < 19 || min_utc.Length > 24)
          {
            errorCodeAndMessage[400] = "true.";
          }
        }

        if (min_utc != "" && min_utc != null)
        {
          try
          {
            min_utc = DateTime.Parse(min_utc).ToString(full_time_formatter);
          }
          catch (Exception)
          {
            errorCodeAndMessage[400] = "true.";
          }
        }

        try
        {
          if (last_n_data != null)
          {
            int tempInt = int.Parse(last_n_data);
            if (tempInt < 0)
            {
              // The throw sends negative values to the same catch as unparsable text, so both end
              // as error 400.
              throw new Exception("This is being thrown to reuse the catch code.");
            }
          }
        }
        catch (Exception)
        {
          errorCodeAndMessage[400] = "true.";
        }

        //example: 400 should get thrown if we have Count_Only=numdajfkl;
        if (count_only != null)
        {
          // Normalizing to "True" makes the caller's later test against "false" select count-only
          // mode; null leaves count_only untouched and means no count-only request.
          if (count_only.ToLower().Equals("true"))
          {
            count_only = "True";
          }
          else if (count_only.ToLower().Equals("false"))
          {
            count_only = "false";
          }
          else
          {
            errorCodeAndMessage[400] = "true.";
          }
        }
      }
      catch (Exception)
      {
      }
    }
    #endregion

    #region fixMessageCodeNumbers(string incoming_number)
    /// <summary>
    /// Left-pads with zeros to four characters: "1" becomes "0001" and "3" becomes "0003", while
    /// "1016" or longer codes are returned unchanged.
    /// </summary>
    public string fixMessageCodeNumbers(string incoming_number)
    {
      while (incoming_number.Length < 4)
      {
        incoming_number = incoming_number.Insert(0, "0");
      }

      return incoming_number;
    }
    #endregion

    #endregion
  }
}
