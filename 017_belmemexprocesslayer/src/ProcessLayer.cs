/*
 * Acts as a hub that hands out newly built objects for tests, setups, nameplates, segments,
 * history, diagnostics, watchlists, site data, time series and the CCOM classes. Callers first
 * store an assembly location, a report object and two shared references (pdl and ui) through the
 * setters. Each service getter then builds a new instance and passes those stored values into it.
 * Getters for ProcessLayerDef types only build an empty object and pass nothing in. Values are
 * handed over when a getter runs, so the setters should be called before the getters whose objects
 * need them.
 */
using System;
using belmemex.processlayer.watchlist;
using belmemex.processlayer.site;
using belmemex.processlayer.timeseries;
using belmemex.processlayer.CCOM;

namespace belmemex.processlayer
{
    public class ProcessLayer
    {
        /// <summary>
        /// These service fields only remember the instance built by the latest read of their
        /// getter. No member here reads them back, so every getter returns a new object rather than
        /// a cached one.
        /// </summary>
        private belmemex.processlayer.Test _test;
        private belmemex.processlayer.TestSetup _testSetup;
        private belmemex.processlayer.AssetNP _assetNP;
        private belmemex.processlayer.AssetSeg _assetSeg;
        private belmemex.processlayer.SegParents _segPar;
        private belmemex.processlayer.AssParents _assPar;
        private belmemex.processlayer.Diagnostic _diagnostic;
        private belmemex.processlayer.FaultZoneMessage _faultZoneMessage;
        private belmemex.processlayer.TestHistory _testHistory;
        private belmemex.processlayer.site.SiteLayout_interface _sitelayoutInterface;
        private belmemex.processlayer.watchlist.Watchlist_interface _wlInt;
        private belmemex.processlayer.site.SiteCondition_interface _siteConditionInt;
        private belmemex.processlayer.timeseries.TimeSeries_interface _timeSeriesInt;
        private belmemex.processlayer.CCOM.CCOMAsset _CCOMAsset;
        private belmemex.processlayer.CCOM.CCOMSite _CCOMSite;
        private belmemex.processlayer.CCOM.APIConnection _APIConnection;
        private belmemex.processlayer.CCOM.CCOMDashboard _CCOMDashboard;

        /// <summary>
        /// Likewise these definition fields are overwritten on each read of the matching getter and
        /// are not otherwise used in this class.
        /// </summary>
        private ProcessLayerDef.AssetTestSetupSummary _PLAssetTestSetupSummary;
        private ProcessLayerDef.AssetSpace.Watchlist.WatchlistFill _PLWatchlistFill;
        private ProcessLayerDef.AssetSpace.Nameplate.AssetNameplateSummary _PLAssetNameplateSummary;
        private ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment _PLAssetsOnSegment;
        private ProcessLayerDef.AssetSpace.Segment.SegmentParents _PLSegmentParents;
        private ProcessLayerDef.AssetSpace.Segment.AssetParents _PLAssetParents;
        private ProcessLayerDef.Site.SiteLayout _siteLayout;
        private ProcessLayerDef.Site.SiteCondition _siteCondition;
        private ProcessLayerDef.TimeSeries.TimeSeries _timeSeries;
        private ProcessLayerDef.Site.Segment _segment;
        private ProcessLayerDef.LastTestClassEvent _lastTestEvent;
        private ProcessLayerDef.TestEventInfo _testEventInfo;
        private ProcessLayerDef.TestSetup.TestSetupAttribute _TestSetupAttribute;
        private ProcessLayerDef.Diagnostic.FaultZone _FaultZone;
        private ProcessLayerDef.Diagnostic.FaultZoneMessage _fzMessage;
        private ProcessLayerDef.TestHistory.TestHistoryEventPackage _PLTestHistoryEventPackage;

        /// <summary>
        /// These four stay null until their setters run, so a getter read before then passes null
        /// into the object it builds.
        /// </summary>
        private object ui;
        private object pdl;
        private object report;
        private String assemblyLocation;

        /// <summary>
        /// Builds a new attribute object on every read, so two reads give two unrelated instances.
        /// Keep the returned object in a variable before filling it in.
        /// </summary>
        public ProcessLayerDef.TestSetup.TestSetupAttribute TestSetupAttribute
        {
            get
            {
                _TestSetupAttribute = new ProcessLayerDef.TestSetup.TestSetupAttribute();
                return _TestSetupAttribute;
            }
        }

        /// <summary>
        /// Same pattern as TestSetupAttribute: a fresh empty object per read, with nothing copied
        /// into it.
        /// </summary>
        public ProcessLayerDef.TestEventInfo TestEventInfo
        {
            get
            {
                _testEventInfo = new ProcessLayerDef.TestEventInfo();
                return _testEventInfo;
            }
        }

        public ProcessLayerDef.LastTestClassEvent LastTestClassEvent
        {
            get
            {
                _lastTestEvent = new ProcessLayerDef.LastTestClassEvent();
                return _lastTestEvent;
            }
        }

        public ProcessLayerDef.Site.Segment Segment
        {
            get
            {
                _segment = new ProcessLayerDef.Site.Segment();
                return _segment;
            }
        }

        public ProcessLayerDef.Site.SiteLayout SiteLayout
        {
            get
            {
                _siteLayout = new ProcessLayerDef.Site.SiteLayout();
                return _siteLayout;
            }
        }

        public ProcessLayerDef.AssetTestSetupSummary AssetTestSetupSummary
        {
            get
            {
                _PLAssetTestSetupSummary = new ProcessLayerDef.AssetTestSetupSummary();
                return _PLAssetTestSetupSummary;
            }
        }

        /// <summary>
        /// Write-only. The value reaches only objects built after this call: those whose getters
        /// assign setLocation, and the dashboard through setAssembly.
        /// </summary>
        public String setLocation
        {
            set { assemblyLocation = value; }
        }

        /// <summary>
        /// Write-only. Objects built earlier keep whatever report value they were given when they
        /// were built.
        /// </summary>
        public object setReportRef
        {
            set { report = value; }
        }

        /// <summary>
        /// Each read builds a new Test and passes it the current location, report, pdl and ui. The
        /// same four-step hand-over recurs in most service getters below.
        /// </summary>
        public Test Test
        {
            get
            {
                _test = new Test();
                _test.setLocation = assemblyLocation;
                _test.setReportRef = report;
                _test.setPDoRef(ref pdl);
                _test.setUIRef(ref ui);
                return _test;
            }
        }

        public belmemex.processlayer.site.SiteLayout_interface SiteLayout_interface
        {
            get
            {
                _sitelayoutInterface = new belmemex.processlayer.site.SiteLayout_interface();
                _sitelayoutInterface.setLocation = assemblyLocation;
                _sitelayoutInterface.setReportRef = report;
                _sitelayoutInterface.setPDoRef(ref pdl);
                _sitelayoutInterface.setUIRef(ref ui);
                return _sitelayoutInterface;
            }
        }

        /// <summary>The log-in token (route api/Security/TokenRequest).</summary>
        public belmemex.processlayer.site.Login_interface Security
        {
            // Unlike the other service getters, the login object is held only in a local variable,
            // so no field records the last one built.
            get
            {
                belmemex.processlayer.site.Login_interface login = new belmemex.processlayer.site.Login_interface();
                login.setLocation = assemblyLocation;
                login.setReportRef = report;
                login.setPDoRef(ref pdl);
                login.setUIRef(ref ui);
                return login;
            }
        }

        public TestSetup TestSetup
        {
            get
            {
                _testSetup = new TestSetup();
                _testSetup.setLocation = assemblyLocation;
                _testSetup.setReportRef = report;
                _testSetup.setPDoRef(ref pdl);
                _testSetup.setUIRef(ref ui);
                return _testSetup;
            }
        }

        /// <summary>
        /// AssetNP gets the same location, report, pdl and ui hand-over as Test.
        /// </summary>
        public AssetNP AssetNP
        {
            get
            {
                _assetNP = new AssetNP();
                _assetNP.setLocation = assemblyLocation;
                _assetNP.setReportRef = report;
                _assetNP.setPDoRef(ref pdl);
                _assetNP.setUIRef(ref ui);
                return _assetNP;
            }
        }

        public ProcessLayerDef.AssetSpace.Nameplate.AssetNameplateSummary AssetNameplateSummary
        {
            get
            {
                _PLAssetNameplateSummary = new ProcessLayerDef.AssetSpace.Nameplate.AssetNameplateSummary();
                return _PLAssetNameplateSummary;
            }
        }

        public AssetSeg AssetSeg
        {
            get
            {
                _assetSeg = new AssetSeg();
                _assetSeg.setLocation = assemblyLocation;
                _assetSeg.setReportRef = report;
                _assetSeg.setPDoRef(ref pdl);
                _assetSeg.setUIRef(ref ui);
                return _assetSeg;
            }
        }

        public ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment AssetsOnSegment
        {
            get
            {
                _PLAssetsOnSegment = new ProcessLayerDef.AssetSpace.Segment.AssetsOnSegment();
                return _PLAssetsOnSegment;
            }
        }

        public SegParents SegParents
        {
            get
            {
                _segPar = new SegParents();
                _segPar.setLocation = assemblyLocation;
                _segPar.setReportRef = report;
                _segPar.setPDoRef(ref pdl);
                _segPar.setUIRef(ref ui);
                return _segPar;
            }
        }

        public ProcessLayerDef.AssetSpace.Segment.SegmentParents SegmentParents
        {
            get
            {
                _PLSegmentParents = new ProcessLayerDef.AssetSpace.Segment.SegmentParents();
                return _PLSegmentParents;
            }
        }

        public AssParents AssParents
        {
            get
            {
                _assPar = new AssParents();
                _assPar.setLocation = assemblyLocation;
                _assPar.setReportRef = report;
                _assPar.setPDoRef(ref pdl);
                _assPar.setUIRef(ref ui);
                return _assPar;
            }
        }

        public ProcessLayerDef.AssetSpace.Segment.AssetParents AssetParents
        {
            get
            {
                _PLAssetParents = new ProcessLayerDef.AssetSpace.Segment.AssetParents();
                return _PLAssetParents;
            }
        }

        public ProcessLayerDef.TestHistory.TestHistoryEventPackage TestHistoryEventPackage
        {
            get
            {
                _PLTestHistoryEventPackage = new ProcessLayerDef.TestHistory.TestHistoryEventPackage();
                return _PLTestHistoryEventPackage;
            }
        }

        public TestHistory TestHistory
        {
            get
            {
                _testHistory = new TestHistory();
                _testHistory.setLocation = assemblyLocation;
                _testHistory.setReportRef = report;
                _testHistory.setPDoRef(ref pdl);
                _testHistory.setUIRef(ref ui);
                return _testHistory;
            }
        }

        /// <summary>
        /// Diagnostic receives only pdl and ui, with no location or report, so it cannot see a
        /// value set through setLocation or setReportRef.
        /// </summary>
        public Diagnostic Diagnostic
        {
            get
            {
                _diagnostic = new Diagnostic();
                _diagnostic.setPDoRef(ref pdl);
                _diagnostic.setUIRef(ref ui);
                return _diagnostic;
            }
        }

        public ProcessLayerDef.Diagnostic.FaultZone FaultZone
        {
            get
            {
                _FaultZone = new ProcessLayerDef.Diagnostic.FaultZone();
                return _FaultZone;
            }
        }

        /// <summary>
        /// As with Diagnostic, only pdl and ui are passed here.
        /// </summary>
        public FaultZoneMessage FaultZoneMessage
        {
            get
            {
                _faultZoneMessage = new FaultZoneMessage();
                _faultZoneMessage.setPDoRef(ref pdl);
                _faultZoneMessage.setUIRef(ref ui);
                return _faultZoneMessage;
            }
        }

        /// <summary>
        /// Distinct from the FaultZoneMessage getter above, which returns the service class. This
        /// one returns an empty ProcessLayerDef.Diagnostic.FaultZoneMessage.
        /// </summary>
        public ProcessLayerDef.Diagnostic.FaultZoneMessage FaultZoneMessageObj
        {
            get
            {
                _fzMessage = new ProcessLayerDef.Diagnostic.FaultZoneMessage();
                return _fzMessage;
            }
        }

        public belmemex.processlayer.watchlist.Watchlist_interface Watchlist_interface
        {
            get
            {
                _wlInt = new belmemex.processlayer.watchlist.Watchlist_interface();
                _wlInt.setLocation = assemblyLocation;
                _wlInt.setReportRef = report;
                _wlInt.setPDoRef(ref pdl);
                _wlInt.setUIRef(ref ui);
                return _wlInt;
            }
        }

        public ProcessLayerDef.AssetSpace.Watchlist.WatchlistFill WatchlistFill
        {
            get
            {

                _PLWatchlistFill = new ProcessLayerDef.AssetSpace.Watchlist.WatchlistFill();
                return _PLWatchlistFill;
            }
        }

        public belmemex.processlayer.site.SiteCondition_interface SiteCondition_interface
        {
            get
            {
                _siteConditionInt = new belmemex.processlayer.site.SiteCondition_interface();
                _siteConditionInt.setLocation = assemblyLocation;
                _siteConditionInt.setReportRef = report;
                _siteConditionInt.setPDoRef(ref pdl);
                _siteConditionInt.setUIRef(ref ui);
                return _siteConditionInt;
            }
        }

        public ProcessLayerDef.Site.SiteCondition SiteCondition
        {
            get
            {
                _siteCondition = new ProcessLayerDef.Site.SiteCondition();
                return _siteCondition;
            }
        }

        /// <summary>
        /// Returns the bare definition type. TimeSeries_interface below is the service object that
        /// receives location, report and references.
        /// </summary>
        public ProcessLayerDef.TimeSeries.TimeSeries TimeSeries
        {
            get
            {
                _timeSeries = new ProcessLayerDef.TimeSeries.TimeSeries();
                return _timeSeries;
            }
        }

        public belmemex.processlayer.timeseries.TimeSeries_interface TimeSeries_interface
        {
            get
            {
                _timeSeriesInt = new belmemex.processlayer.timeseries.TimeSeries_interface();
                _timeSeriesInt.setLocation = assemblyLocation;
                _timeSeriesInt.setReportRef = report;
                _timeSeriesInt.setPDoRef(ref pdl);
                _timeSeriesInt.setUIRef(ref ui);
                return _timeSeriesInt;
            }
        }

        /// <summary>
        /// The CCOM getters pass only pdl and ui, not location or report.
        /// </summary>
        public belmemex.processlayer.CCOM.CCOMAsset CCOMAsset_interface
        {
            get
            {
                _CCOMAsset = new belmemex.processlayer.CCOM.CCOMAsset();
                _CCOMAsset.setPDoRef(ref pdl);
                _CCOMAsset.setUIRef(ref ui);
                return _CCOMAsset;
            }
        }

        public belmemex.processlayer.CCOM.CCOMSite CCOMSites_interface
        {
            get
            {
                _CCOMSite = new belmemex.processlayer.CCOM.CCOMSite();
                _CCOMSite.setPDoRef(ref pdl);
                _CCOMSite.setUIRef(ref ui);
                return _CCOMSite;
            }
        }

        /// <summary>
        /// The body is identical to CCOMSites_interface. Both build a plain CCOMSite with the same
        /// setup and both overwrite _CCOMSite, so nothing in this class tells the two apart.
        /// </summary>
        public belmemex.processlayer.CCOM.CCOMSite CCOMSitesByUUID_interface
        {
            get
            {
                _CCOMSite = new belmemex.processlayer.CCOM.CCOMSite();
                _CCOMSite.setPDoRef(ref pdl);
                _CCOMSite.setUIRef(ref ui);
                return _CCOMSite;
            }
        }

        /// <summary>
        /// Builds a new APIConnection on each read, so any state it sets up lives only in that
        /// instance and is not shared with objects from later reads.
        /// </summary>
        public belmemex.processlayer.CCOM.APIConnection Connection_interface
        {
            get
            {
                _APIConnection = new belmemex.processlayer.CCOM.APIConnection();
                _APIConnection.setPDoRef(ref pdl);
                _APIConnection.setUIRef(ref ui);
                return _APIConnection;
            }
        }
        /// <summary>
        /// Receives its setup differently from the other getters: the location goes through
        /// setAssembly and pdl through setPDLRef, and no ui or report is passed.
        /// </summary>
        public belmemex.processlayer.CCOM.CCOMDashboard CCOMDashboard_interface
        {
            get
            {
                _CCOMDashboard = new belmemex.processlayer.CCOM.CCOMDashboard();
                
                _CCOMDashboard.setAssembly(assemblyLocation);
                // The dynamic cast defers overload resolution to run time, against pdl's actual
                // type. If no setPDLRef overload accepts that type, reading this getter throws a
                // runtime binder exception instead of failing at compile time.
                _CCOMDashboard.setPDLRef((dynamic)pdl);

                return _CCOMDashboard;
            }
        }

        /// <summary>
        /// The parameter is by ref, but only its current value is copied. Reassigning the caller's
        /// variable later does not change what this class holds, so call again after replacing the
        /// object.
        /// </summary>
        public void setPDoRef(ref object _pdl)
        {
            pdl = _pdl;
        }

        /// <summary>
        /// As with setPDoRef, the value is copied, and only objects built afterwards receive the
        /// new ui.
        /// </summary>
        public void setUIRef(ref object _ui)
        {
            ui = _ui;
        }

        /// <summary>
        /// Returns whatever setUIRef last stored, or null if it was never called.
        /// </summary>
        public object getUIRef()
        {
            return ui;
        }

        /// <summary>
        /// Returns the object stored by setPDoRef, or null before that call.
        /// </summary>
        public object gePDLRef()
        {
            return pdl;
        }
    }
}
