using System;
using BelteDor.AssetManager;
using Xunit;
using ZenroLin;

namespace BelteDor.Tests
{
    /// <summary>The asset header of the Analyst GUI: AssetInfoBL.GetAssetInfo over AssetInfoDal over the data layer (getAssetsList).</summary>
    [Collection("analyst")]
    public class AssetInfoJobsTests
    {
        readonly AnalystFixture _f;

        public AssetInfoJobsTests(AnalystFixture f)
        {
            _f = f;
        }

        [Fact]
        public void TheSelectedAssetIsReadWithItsTypeAndManufacturer()
        {
            var assetInfo = new AssetInfoBL(new LantaNor.AssetManager.AssetInfoDal());
            string uuid = _f.AddAsset("S5", "Feed Pump");
            // Its manufacturer the first of the schema's list (the one the add-asset window selects).
            _f.Exec("UPDATE asset SET lc_manu_id = 0, lc_user_as_tag = 'FP-1' WHERE UUID = @p0", uuid);

            var asset = assetInfo.GetAssetInfo(new SelectionIdentifier("S5", belmemex.util.BelmemexAssetType.ASSET_TYPE_INDUCTION_MOTOR, uuid));

            Assert.Equal("Feed Pump", asset.UserTagIdent);
            Assert.Equal("Induction Motor", asset.AssetTypeName);
            Assert.Equal("Unknown", asset.ManufacturerName);
            Assert.Equal("FP-1", asset.LcUserAsTag);
        }
    }
}
