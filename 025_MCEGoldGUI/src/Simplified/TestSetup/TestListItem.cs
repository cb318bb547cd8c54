/*
 * Wraps one list-value row as a drop-down entry, exposing its ids, numeric value, caption and the
 * row itself.
 */
using System;
using System.Data;

namespace MCEGoldGUI.Simplified.TestSetup
{
    /// <summary>
    /// Drop-down entry built from one q_belmemex_ts_list_values row; ToString supplies the text the
    /// ComboBox shows.
    /// </summary>
    public class TestListItem
    {
        public int ListItemId { get; private set; }
        public ZenroLin.BelmemexTestSetupListItem ListId { get; private set; }
        public double ListValue { get; private set; }
        public string Caption { get; private set; }
        public DataRow Row { get; private set; }

        /// <summary>
        /// A null row leaves every property at its default, including a null Caption.
        /// </summary>
        public TestListItem(DataRow row)
        {
            if (row != null)
            {
                this.ListItemId = int.Parse(row["ts_list_item_id"].ToString());
                this.ListId = (ZenroLin.BelmemexTestSetupListItem)int.Parse(row["ts_list_id"].ToString());

                // A ts_list_value that fails to parse leaves ListValue at 0 instead of failing. A
                // bad id column still throws from int.Parse.
                try { this.ListValue = double.Parse(row["ts_list_value"].ToString()); }
                catch (Exception) { }

                this.Caption = row["ts_caption"].ToString();

                this.Row = row;
            }
        }

        public override string ToString()
        {
            return this.Caption;
        }
    }
}
