/*
 * Builds tables and data sets by hand with the column names each class reads, hands a row or a
 * whole set to `Asset`, `WatchList`, `MessageUtil` or `TechComponentLoader`, and checks what comes
 * back. `MessageUtil` works on one template set passed by `ref`, so each of its calls adds to or
 * edits the rows the earlier calls left. Each test builds its own data, so the tests share no
 * state and need no order.
 */
using System;
using System.Data;
using belmemex.util;
using Xunit;
using ZenroLin.AssetManager;
using ZenroLin.Messaging;
using ZenroLin.TechComponentInfo;

namespace ZenroLin.Tests
{
    /// <summary>
    /// Entities built from data rows, and MessageUtil filling the message template tables.
    /// </summary>
    public class EntityAndMessageTests
    {
        [Fact]
        public void AssetAndWatchListReadTheirRows()
        {
            // The columns carry the names the `Asset` constructor reads. `Rows.Add` fills them by
            // position, so the values on the row below must follow this column order.
            var assets = new DataTable("asset");
            assets.Columns.Add("user_tag_ident", typeof(string));
            assets.Columns.Add("asset_UUID", typeof(string));
            assets.Columns.Add("asset_org_site", typeof(string));
            assets.Columns.Add("belmemex_as_type_id", typeof(int));
            assets.Columns.Add("lc_health_level_id", typeof(int));
            assets.Columns.Add("belmemex_as_type_name", typeof(string));
            assets.Columns.Add("manuf_trade_name", typeof(string));
            assets.Columns.Add("lc_user_as_tag", typeof(string));
            // The manufacturer value is DBNull; the test expects `Asset` to return an empty string
            // for it, not null.
            var row = assets.Rows.Add("Pump 7", "UUID-7", "SITE1", 1, 3, "Induction Motor", DBNull.Value, "P7");
            var asset = new Asset(row);
            Assert.Equal("Pump 7", asset.UserTagIdent);
            // Type id 1 from the row is expected to come back as the induction motor asset type.
            Assert.Equal(BelmemexAssetType.ASSET_TYPE_INDUCTION_MOTOR, asset.AssetType);
            Assert.Equal(3, asset.HealthLevelID);
            Assert.Equal("", asset.ManufacturerName);

            // The watch-list table is put in a `DataSet` so that `WatchlistDS` can be checked to
            // be this same set.
            var ds = new DataSet();
            var wl = ds.Tables.Add("watch_list");
            wl.Columns.Add("watch_list_id", typeof(int));
            wl.Columns.Add("belmemex_agent_uuid", typeof(string));
            wl.Columns.Add("gmt_created", typeof(string));
            wl.Columns.Add("description", typeof(string));
            wl.Columns.Add("is_shared", typeof(bool));
            wl.Columns.Add("watch_list_name", typeof(string));
            wl.Columns.Add("logon", typeof(string));
            wl.Columns.Add("gmt_last_updated", typeof(string));
            // Typed `object` so the column can hold DBNull in one row and the text "1" in another,
            // as the two `WatchList` rows below need.
            wl.Columns.Add("lc_IsPending", typeof(object));
            wl.Columns.Add("data_value", typeof(string));
            // `data_value` holds data-set XML, which `DataValue` is expected to parse into a set
            // with an asset table.
            var xml = "<NewDataSet><asset><asset_UUID>UUID-7</asset_UUID></asset></NewDataSet>";
            var stamp = new DateTime(2020, 5, 1, 8, 30, 0).ToString();
            // Description and pending flag are DBNull here; they are expected to read as "" and 0.
            var list = new WatchList(wl.Rows.Add(12, "AGENT-1", stamp, DBNull.Value, true, "Pumps", "jdoe", stamp, DBNull.Value, xml));
            Assert.Equal(12, list.Id);
            Assert.Equal("", list.Description);
            Assert.Equal(0, list.IsPending);
            Assert.True(list.IsShared);
            Assert.Equal("UUID-7", list.DataValue.Tables["asset"].Rows[0]["asset_UUID"]);
            Assert.Same(ds, list.WatchlistDS);
            // A pending flag in the row is read as a number.
            Assert.Equal(1, new WatchList(wl.Rows.Add(13, "AGENT-1", stamp, "x", false, "Fans", "jdoe", stamp, "1", xml)).IsPending);
        }

        /// <summary>
        /// Creates empty copies of the four message template tables `MessageUtil` fills. Columns
        /// default to string, except the int type id and the byte-array image column.
        /// </summary>
        static DataSet NewTemplate()
        {
            var ds = new DataSet();
            var msg = ds.Tables.Add("q_belmemex_msg_tmp");
            foreach (var c in new[] { "msg_class_id", "msg_type_id", "data_value", "org_agent_site", "agent_uuid", "title", "gmt_created", "lc_ispending" }) msg.Columns.Add(c);
            var chr = ds.Tables.Add("q_belmemex_msg_chr_tmp");
            foreach (var c in new[] { "belmemex_msg_nc_type_id", "data_value", "rstat_type_code", "lc_ispending" }) chr.Columns.Add(c);
            // An int column makes the `Select` filters below compare numbers.
            chr.Columns["belmemex_msg_nc_type_id"].DataType = typeof(int);
            // Two characteristic rows are seeded in advance, because `UpdateMsgChrData` edits an
            // existing row. It does not add one.
            chr.Rows.Add(1, null, 0, 0);
            chr.Rows.Add(2, null, 0, 0);
            var am = ds.Tables.Add("q_belmemex_asset_msg_tmp");
            foreach (var c in new[] { "asset_org_site", "asset_UUID", "rstat_type_code", "lc_ispending" }) am.Columns.Add(c);
            var blob = ds.Tables.Add("q_belmemex_msg_blob_tmp");
            foreach (var c in new[] { "msg_blob_data_id", "name", "extension", "gmt_created", "rstat_type_code", "lc_ispending" }) blob.Columns.Add(c);
            blob.Columns.Add("image_data", typeof(byte[]));
            return ds;
        }

        [Fact]
        public void MessageUtilFillsTheTemplateTables()
        {
            var ds = NewTemplate();
            // Built in replication mode with a site and an agent. The inserted message row is
            // expected to carry both, with a pending flag of "1".
            var util = new MessageUtil(AppMode.ReplicationMode, "SITE1", "AGENT-1");
            util.InsertMessageRow(ref ds, "1", "8", "Check bearings", "Note", "2020-05-01 08:30:00");
            var msg = ds.Tables["q_belmemex_msg_tmp"].Rows[0];
            Assert.Equal("SITE1", msg["org_agent_site"]);
            Assert.Equal("AGENT-1", msg["agent_uuid"]);
            Assert.Equal("1", msg["lc_ispending"]);

            // In live mode, the value 5 is expected in the row with type id 2, with pending "0".
            // The row with type id 1 keeps its DBNull.
            util.UpdateMsgChrData(ref ds, AppMode.live, MessageUtil.MsgChrKeyType.BELMEMEX_Test, 5);
            var chr = ds.Tables["q_belmemex_msg_chr_tmp"];
            Assert.Equal("5", chr.Select("belmemex_msg_nc_type_id = 2")[0]["data_value"]);
            Assert.Equal("0", chr.Select("belmemex_msg_nc_type_id = 2")[0]["lc_ispending"]);
            Assert.Equal(DBNull.Value, chr.Select("belmemex_msg_nc_type_id = 1")[0]["data_value"]);

            util.InsertAssetMsgRow(ref ds, AppMode.ReplicationMode, new SelectionIdentifier("SITE1", BelmemexAssetType.UnKnown, "UUID-7"));
            Assert.Equal("UUID-7", ds.Tables["q_belmemex_asset_msg_tmp"].Rows[0]["asset_UUID"]);

            // The blob's bytes go into `image_data` unchanged. Its generated id only has to parse
            // as a non-negative long.
            util.InsertMsgBlobRow(ref ds, AppMode.live, new MessageBlob { FileName = "photo", FileExtenstion = "png", DateCreated = "2020-05-01", BlobData = new byte[] { 1, 2, 3 } });
            var blobs = ds.Tables["q_belmemex_msg_blob_tmp"];
            Assert.Equal(1, blobs.Rows.Count);
            Assert.Equal(new byte[] { 1, 2, 3 }, (byte[])blobs.Rows[0]["image_data"]);
            Assert.True(long.Parse(blobs.Rows[0]["msg_blob_data_id"].ToString()) >= 0);
        }

        [Fact]
        public void TechComponentLoaderReadsTheLicensedEquipment()
        {
            // The set holds an MCE table and a lockout table but no EMAX table, so `EmaxComp` is
            // expected to stay null.
            var dss = new DataSet();
            var mce = dss.Tables.Add("MCE");
            foreach (var c in new[] { "ComponentName", "belmemex_tech_class_id", "tech_type_name", "Voltage", "access_right" }) mce.Columns.Add(c);
            // All cells are strings; the voltage "5000" is expected back as the number 5000.
            mce.Rows.Add("1", "1", "MCE", "5000", "3");
            var lockout = dss.Tables.Add("lockout_asset_type");
            lockout.Columns.Add("belmemex_as_type_id");
            // Locked-out type ids are given as strings "4" and "8" and expected back as ints in
            // row order.
            lockout.Rows.Add("4");
            lockout.Rows.Add("8");

            var loader = new TechComponentLoader(dss);
            Assert.Equal(5000, loader.MCEComp.voltage);
            Assert.Equal("MCE", loader.MCEComp.techTypeName);
            Assert.Null(loader.EmaxComp);
            Assert.Equal(new[] { 4, 8 }, loader.LockOutAssetTypes.ToArray());
            Assert.Equal(0, loader.LockOutComp);
        }
    }
}
