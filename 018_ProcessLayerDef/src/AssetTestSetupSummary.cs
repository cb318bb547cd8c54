/*
 * Bundles an asset, its test setup, probes and a status message; TestSetupInfo keeps one.
 */
using System.Collections.Generic;

namespace ProcessLayerDef
{
    public class AssetTestSetupSummary
    {
        public Asset oAsset;
        public TestSetup.TestSetupObj TS;
        public List<TestSetup.TestSetupProbe> TSProbes;
        public APIMessage Message;
    }
}
