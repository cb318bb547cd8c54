/*
 * Shows a read-only grid of either the EAC task queue or the EAM schedule, chosen by the mode
 * given to the constructor: 0 picks the task view, any other value the schedule view. loadTables
 * runs at construction and on each Refresh click, and reads the checkbox to decide whether the
 * binary data_value column is fetched and turned into text. Each build method assembles its SQL,
 * fills a DataSet through runSQLQuery, rewrites columns in the first table and binds that table to
 * mainDGV. Any error is shown in a message box and leaves the grid as it was.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace eacMangement {
  public partial class dataSetViewerForm : Form {
    /// <summary>
    /// Kept for every refresh, because each query opens its own connection through runSQLQuery.
    /// </summary>
    private string _connectionString = "";
    /// <summary>
    /// Set once in the constructor and read by loadTables on every load.
    /// </summary>
    private int _sqlMode = 0;
    public dataSetViewerForm(string connection_string,int sql_mode) {
      InitializeComponent();
      _connectionString=connection_string;
      mainDGV.ReadOnly = true;
      _sqlMode = sql_mode;
      // The grid loads right away, while the checkbox is still unchecked, so this first query
      // leaves out data_value.
      loadTables();
    }
    #region logic
    private void buildScheduleDisplay(bool show_data_value) {
      
      System.Data.DataSet ds = new System.Data.DataSet();
      // Rows come newest first by creation date. The left joins keep schedule rows that match no
      // configuration, EAM or test type, and those columns are then DBNull.
      string sql_string = "select eam_schedule.sched_config_uuid,eam_schedule.gmt_creation_date , eam_schedule.completed,  eam.user_tag_ident, eam_surveillance_configuration.network_save_interval_in_hours,eam_surveillance_configuration.network_save_interval_in_hours, eam_surveillance_configuration.gmt_start_date,eam_surveillance_configuration.gmt_end_date, eam_surveillance_configuration.last_network_gmt_save_time, eam_surveillance_configuration.test_order,ref_BelmeMex_test_type.test_name ";
      if (show_data_value) {
        sql_string += ", eam_schedule.data_value ";
      }
      sql_string += " from eam_schedule" +
        " left join eam_surveillance_configuration on eam_surveillance_configuration.sched_config_uuid=eam_schedule.sched_config_uuid" +
        " left join eam on eam.UUID=eam_surveillance_configuration.eam_uuid" +
        " left join ref_BelmeMex_test_type on ref_BelmeMex_test_type.test_type_id=eam_surveillance_configuration.test_type_id" +
        " order by eam_schedule.gmt_creation_date desc";

      try {
        // runSQLQuery throws when the query fails, so the catch below shows the SQL error.
        ds = runSQLQuery(sql_string, _connectionString);
        // The bytes are decoded into a new text column. The old column is then dropped and the new
        // one takes its name, so the grid shows data_value as a string.
        if (show_data_value) {
          System.Text.ASCIIEncoding enc = new System.Text.ASCIIEncoding();
          ds.Tables[0].Columns.Add("data_value_temp");
          string temp_string;
          foreach (DataRow dr in ds.Tables[0].Rows) {
            if (show_data_value) {
              if (dr["data_value"] != null && !(dr["data_value"] is DBNull)) {
                // The bytes are read as UTF-16 first. If that text begins with the nine-character
                // marker, the rest after the marker is shown; otherwise the same bytes are read
                // again as ASCII. A DBNull value leaves data_value_temp empty.
                temp_string = Encoding.Unicode.GetString((byte[])dr["data_value"]);
                if (temp_string.StartsWith("@<('.'<)@")) {
                  dr["data_value_temp"] = temp_string.Substring(9);
                } else {
                  dr["data_value_temp"] = enc.GetString((byte[])dr["data_value"]);
                }
              }
            }
          }
          ds.Tables[0].Columns.Remove("data_value");
          ds.Tables[0].Columns["data_value_temp"].ColumnName = "data_value";
        }
        mainDGV.DataSource = ds.Tables[0];
      } catch (Exception ex) {
        System.Windows.Forms.MessageBox.Show("ERROR buildScheduleDisplay- " + ex.Message);
      }
    }

    private void buildTaskDisplay(bool show_data_value) {

      System.Data.DataSet ds = new System.Data.DataSet();
      // top 100 combined with the descending order keeps only the 100 latest requests. task_type
      // is selected as an empty string so that there is a column for the label filled in below.
      string sql_string = "select top 100 eac_task_queue.task_uuid,  eam.user_tag_ident as 'eam_name',  eac_task_queue.gmt_request_time, '' as 'task_type', eac_task_queue.eam_action_type, ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_name, ref_BelmeMex_test_type.test_name,agent.name as 'agent_name',eac_task_queue.priority,eac_task_queue.completed,eac_task_queue.gmt_completed_time,eac_task_queue.test_event_uuid, eac_task_queue.lc_IsPending";
      if (show_data_value) {
        sql_string += ",eac_task_queue.data_value ";
      }
      sql_string += " from eac_task_queue" +
        " left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_sect_id=eac_task_queue.belmemex_as_sect_id" +
        " left join ref_BelmeMex_test_type on ref_BelmeMex_test_type.test_type_id=eac_task_queue.test_type_id" +
        " left join agent on agent.org_agent_site=eac_task_queue.org_agent_site and agent.agent_id=eac_task_queue.agent_id" +
        " left join eam on eam.uuid= eac_task_queue.eam_uuid" +
        " order by eac_task_queue.gmt_request_time desc";

      try {
        ds = runSQLQuery(sql_string, _connectionString);
        // Both columns are added even when data_value is not fetched. In that case data_value_temp
        // stays empty and is removed again at the end.
        ds.Tables[0].Columns.Add("data_value_temp");
        ds.Tables[0].Columns.Add("status");
        System.Text.ASCIIEncoding enc = new System.Text.ASCIIEncoding();
        string temp_string;
        foreach (DataRow dr in ds.Tables[0].Rows) {        
          if (show_data_value) {
            if (dr["data_value"] != null && !(dr["data_value"] is DBNull)) {
              temp_string = Encoding.Unicode.GetString((byte[])dr["data_value"]);
              if (temp_string.StartsWith("@<('.'<)@")) {
                dr["data_value_temp"] = temp_string.Substring(9);
              } else {
                dr["data_value_temp"] = enc.GetString((byte[])dr["data_value"]);
              }
            }
          }
          // A DBNull action type is not null here. Its ToString gives an empty string, so it falls
          // into the "" case. Codes outside the list are shown as their number; for example, 5
          // shows as "5".
          if (dr["eam_action_type"] != null) {
            switch (dr["eam_action_type"].ToString()) {
              case "6":
                dr["task_type"] = "On Demand";
                break;
              case "8":
                dr["task_type"] = "Local Test for upsync";
                break;
              case "0":
                dr["task_type"] = "EAM Task";
                break;
              case "9":
                dr["task_type"] = "Uploading EAM Config";
                break;
              case "2":
                dr["task_type"] = "Link EAM To Segment";
                break;
              case "3":
                dr["task_type"] = "UnLink EAM FROM Segment";
                break;
              case "1":
                dr["task_type"] = "EAC Task";
                break;
              case "":
                dr["task_type"] = "Bod Interface";
                break;
              default:
                dr["task_type"] = dr["eam_action_type"].ToString();
                break;
            }
          }
          // The lookup finds lc_IsPending because DataRow column names fall back to a
          // case-insensitive match. Values other than 0, 1 and 2, including DBNull, leave status
          // empty.
          if (dr["lc_ispending"] != null) {
            switch (dr["lc_ispending"].ToString()) {
              case "0":
                dr["status"]="Upsynced";
                break;
              case "1":
                dr["status"] = "In Queue";
                break;
              case "2":
                dr["status"] = "Awaiting upsync";
                break;
            }
          }
        }
        // Order matters here. The rename frees the name data_value_temp, so the Contains check
        // below removes that column only when data_value was not fetched.
        if (show_data_value) {
          ds.Tables[0].Columns.Remove("data_value");
          ds.Tables[0].Columns["data_value_temp"].ColumnName = "data_value";
        }
        if (ds.Tables[0].Columns.Contains("data_value_temp") ){
          ds.Tables[0].Columns.Remove("data_value_temp");
        }
        // The raw codes are dropped because task_type and status now carry their labels.
        ds.Tables[0].Columns.Remove("lc_ispending");
        ds.Tables[0].Columns.Remove("eam_action_type");
        mainDGV.DataSource = ds.Tables[0];
      } catch (Exception ex) {
        System.Windows.Forms.MessageBox.Show("ERROR buildTaskDisplay- " + ex.Message);
      }
    }

    /// <summary>
    /// Any failure in connecting or filling is passed on to the caller as an exception.
    /// </summary>
    private System.Data.DataSet runSQLQuery(string query_string, string connection_string) {
      System.Data.DataSet dataSetResults = new System.Data.DataSet();
      try {

        // The using block closes the connection once Fill returns or throws. The filled DataSet
        // keeps its rows after the connection is closed.
        using (SqlConnection cn = new SqlConnection(connection_string)) {
          cn.Open();
          SqlDataAdapter da = new SqlDataAdapter(query_string, cn);
          da.Fill(dataSetResults);
        }
      } catch (Exception) {
        throw;
      }
      return dataSetResults;
    }
    #endregion
    #region UI interaction
    private void refreshBtn_Click(object sender, EventArgs e) {
      // Each click runs a fresh query with the checkbox's current state, so toggling the checkbox
      // takes effect only on refresh.
      loadTables();
    }
    #endregion
    #region UI
    private void loadTables() {
      if (_sqlMode == 0)
        buildTaskDisplay(showDataBtn.Checked);
      else
        buildScheduleDisplay(showDataBtn.Checked);
    }
    #endregion
  }
}
