/*
 * Holds the timing and surveillance options for EAM work, with a built-in default behind every
 * value. Each constructor first calls setDefaults and then overwrites fields from explicit
 * arguments or from row 0 of an eam_settings DataTable, so any value not supplied keeps its
 * default. Intervals are stored in seconds and exposed in milliseconds; dbcClass divides them by
 * 1000 again when it saves. The default-named members report the built-in values, whatever the
 * current ones are.
 */
using System;
using System.Linq;

namespace eacDefinitions
{
    public class eamSettings
    {
        // defaults
        private bool _runSurveillanceDefault = true;
        /// <summary>
        /// These built-in values are copied into the working fields by setDefaults; nothing in the
        /// class changes them.
        /// </summary>
        private string _surveillanceTestTypeDefault = "13";
        private double _testingIntervalInSecondsDefault = 30;
        private double _synchIntervalInSecondsDefault = 120;
        private double _surveillanceIntervalInSecondsDefault = 120;
        private bool _upsyncSurveillanceDefault = true;
        private int _surveillanceupsyncIntervalDefault = 1;
        private int _maximumDaysToSaveLocalTestsDefault = 4;
        public int defaultMaximumDaysToSaveLocalTests
        {
            get { return this._maximumDaysToSaveLocalTestsDefault; }
        }

        /// <summary>
        /// Returns the current retention in days, unlike defaultMaximumDaysToSaveLocalTests.
        /// </summary>
        public int getMaximumDaysToSaveLocalTests
        {
            get { return _maximumDaysToSaveLocalTests; }
        }

        /// <summary>
        /// The int default of 1 is returned widened to double.
        /// </summary>
        public double defaultSurveillanceUpsyncInterval
        {
            get { return this._surveillanceupsyncIntervalDefault; }
        }

        public string defaultUpsyncSurveillanceAsString
        {
            get { if (this._upsyncSurveillanceDefault) return "1";
                else return "0";
            }
        }
        public double defaultTestingIntervalInMilliSeconds
        {
            // Default seconds times 1000: 30 s gives 30000 ms.
            get { return this._testingIntervalInSecondsDefault*1000; }
        }
        public double defaultSurveillanceTestingIntervalInMilliSeconds
        {
            get { return this._surveillanceIntervalInSecondsDefault*1000; }
        }
        public double defaultSynchIntervalInMilliSeconds
        {
            get { return this._synchIntervalInSecondsDefault*1000; }
        }
        public bool defaultRunSurveillance
        {
            get { return _runSurveillanceDefault; }
        }
        public string defaultRunSurveillanceAsString
        {
            get { if (this._runSurveillanceDefault) return "1";
                else return "0";
            }
        }
        public string defaultSurveillanceTestType
        {
            get { return this._surveillanceTestTypeDefault; }
        }
        /// <summary>
        /// Current value converted to milliseconds: a loaded 45 s gives 45000.
        /// </summary>
        public double testingIntervalInMilliSeconds
        {
            get { return this._testingIntervalInSeconds*1000; }
        }
        public double synchIntervalInMilliSeconds
        {
            get { return this._synchIntervalInSeconds*1000; }
        }
        public double surveillanceTestingIntervalInMilliSeconds
        {
            get { return _surveillanceTestingIntervalInSeconds * 1000; }
        }
        // parameters
        public bool RUN_SURVEILLANCE;
        /// <summary>
        /// These public fields can be set directly. The interval and retention fields below are
        /// private and set only by constructors, so changing them means building a new instance.
        /// </summary>
        public string SURVEILLANCE_TEST_TYPE_ID;
        public bool UPSYNC_SURVEILLANCE_TESTS;
        public int SURVEILLANCE_UPSYNC_INTERVAL_IN_HOURS;
        private double _testingIntervalInSeconds;
        private double _surveillanceTestingIntervalInSeconds;
        private double _synchIntervalInSeconds;
        private int _maximumDaysToSaveLocalTests;

        /// <summary>
        /// Copies every default into the working fields, so even a partial load leaves a full set
        /// of values.
        /// </summary>
        private void setDefaults()
        {
            this._testingIntervalInSeconds = this._testingIntervalInSecondsDefault;
            this._synchIntervalInSeconds = this._synchIntervalInSecondsDefault;
            this._surveillanceTestingIntervalInSeconds = this._surveillanceIntervalInSecondsDefault;
            this._maximumDaysToSaveLocalTests = this._maximumDaysToSaveLocalTestsDefault;
            this.RUN_SURVEILLANCE = this._runSurveillanceDefault;
            this.SURVEILLANCE_TEST_TYPE_ID = this._surveillanceTestTypeDefault;
            this.UPSYNC_SURVEILLANCE_TESTS = this._upsyncSurveillanceDefault;
            this.SURVEILLANCE_UPSYNC_INTERVAL_IN_HOURS = this._surveillanceupsyncIntervalDefault;
        }
        public eamSettings ()
	    {
            setDefaults();
	    }
        /// <summary>
        /// Overrides every value. The surveillance interval comes after the upsync interval in the
        /// parameter order.
        /// </summary>
        public eamSettings(bool run_surveillance_mode, string surveillance_test_type_id, double testing_interval_in_seconds, double synch_interval_in_seconds, bool upsync_surveillance_tests, int surveillance_test_upsync_interval, double surveillance_interval_in_seconds, int max_days_to_save_local_test)
        {
            setDefaults();
            this.RUN_SURVEILLANCE = run_surveillance_mode;
            this.SURVEILLANCE_TEST_TYPE_ID = surveillance_test_type_id;
            this._testingIntervalInSeconds = testing_interval_in_seconds;
            this._synchIntervalInSeconds = synch_interval_in_seconds;
            this._surveillanceTestingIntervalInSeconds = surveillance_interval_in_seconds;
            this._maximumDaysToSaveLocalTests = max_days_to_save_local_test;
            // upsync
            this.UPSYNC_SURVEILLANCE_TESTS = upsync_surveillance_tests;
            this.SURVEILLANCE_UPSYNC_INTERVAL_IN_HOURS = surveillance_test_upsync_interval;
        }
        /*
         * <eam_settings>
                <run_surveillance>1</run_surveillance>
                <surveillance_test_type_id>13</surveillance_test_type_id>
            </eam_settings>

        create table eam_settings (
            run_surveillance int comment "Smallint: [Optional] Controls whether the EAM application should run surveillance tests", 
            surveillance_test_type_id, 
            eam_timer_interval_in_seconds, 
            synch_interval_in_seconds, 
            surveillance_interval_in_seconds, 
            upsync_surveillance_tests, 
            surveillance_test_upsync_interval, 
            max_days_to_save_local_test**/
        public eamSettings(System.Data.DataTable eacDT)
        {
            // Defaults are set first, so an empty table or missing optional columns leave them in
            // place.
            setDefaults();
            try
            {
                // Only row 0 is read; any further rows are ignored.
                if (eacDT.Rows.Count > 0)
                {
                    // The run_surveillance column is optional; without it surveillance keeps its
                    // default.
                    if (eacDT.Columns.Contains("run_surveillance"))
                    {
                        string runValue = eacDT.Rows[0]["run_surveillance"].ToString().Trim();
                        // True for "1" or for "true" in any case, after trimming; any other text,
                        // including a blank value, gives false.
                        this.RUN_SURVEILLANCE = runValue == "1" || string.Equals(runValue, "true", StringComparison.OrdinalIgnoreCase);
                    }
                    // These three columns are required. A missing column, or text that
                    // Double.Parse rejects under the current culture, throws, and the empty catch
                    // swallows it. Every field from that point on keeps its default, while earlier
                    // fields keep their loaded values.
                    this.SURVEILLANCE_TEST_TYPE_ID = eacDT.Rows[0]["surveillance_test_type_id"].ToString();
                    this._testingIntervalInSeconds = Double.Parse(eacDT.Rows[0]["eam_timer_interval_in_seconds"].ToString());
                    this._synchIntervalInSeconds = Double.Parse(eacDT.Rows[0]["synch_interval_in_seconds"].ToString());
                    // upsync
                    if (eacDT.Columns.Contains("upsync_surveillance_tests"))
                    {
                        string upsyncValue = eacDT.Rows[0]["upsync_surveillance_tests"].ToString().Trim();
                        this.UPSYNC_SURVEILLANCE_TESTS = upsyncValue == "1" || string.Equals(upsyncValue, "true", StringComparison.OrdinalIgnoreCase);
                    }
                    // Each remaining column is optional and read only when present; an Int32.Parse
                    // or Double.Parse failure here also stops the load, leaving later fields at
                    // their defaults.
                    if (eacDT.Columns.Contains("surveillance_test_upsync_interval"))
                    {
                        this.SURVEILLANCE_UPSYNC_INTERVAL_IN_HOURS = Int32.Parse(eacDT.Rows[0]["surveillance_test_upsync_interval"].ToString());
                    }
                    if (eacDT.Columns.Contains("surveillance_interval_in_seconds"))
                    {
                        this._surveillanceTestingIntervalInSeconds = Double.Parse(eacDT.Rows[0]["surveillance_interval_in_seconds"].ToString());
                    }
                    if (eacDT.Columns.Contains("max_days_to_save_local_test"))
                    {
                        this._maximumDaysToSaveLocalTests = Int32.Parse(eacDT.Rows[0]["max_days_to_save_local_test"].ToString());
                    }
                }
            }
            catch (System.Exception ex)
            {
            }
        }
    }
}
