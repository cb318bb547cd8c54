/*
 * Deserialises hand-written JSON into the update API models through HttpContent.ReadAsAsync, the
 * path a Web API client takes. It then checks the members the launcher reads. The first test
 * covers the enterprise, package and package-section models, including a base64 data round trip
 * and its checksum. The second covers the auto-configuration model, whose Configurations field is
 * base64 of an XML DataSet that is read back into tables.
 */
using System;
using System.Data;
using System.IO;
using System.Net.Http;
using System.Net.Http.Formatting;
using System.Text;
using Entities;
using Xunit;

namespace WebApiModel.Tests
{
    /// <summary>
    /// The update web API answers with these models as JSON; a Web API client reads them with
    /// ReadAsAsync, and the launcher (044) then reads the members checked here.
    /// </summary>
    public class WebApiModelJsonTests
    {
        /// <summary>
        /// The JSON media type makes ReadAsAsync pick the JSON formatter; .Result blocks until the
        /// read completes.
        /// </summary>
        static T Read<T>(string json) =>
            new StringContent(json, Encoding.UTF8, "application/json").ReadAsAsync<T>().Result;

        [Fact]
        public void UpdateModelsCarryWhatTheLauncherReads()
        {
            var enterprise = Read<EnterpriseInfoWebApiModel>(@"{
                ""EnterpriseInfo"": [ { ""EntID"": 7, ""EnterpriseName"": ""Plant"", ""ReleaseInfoId"": 12, ""EnableDownload"": 1,
                    ""ReleaseInfo"": { ""ReleaseId"": 12, ""Version"": ""5.2.1"", ""BelmeMexProductID"": ""MCEGOLD"", ""AppModeId"": 3 } } ],
                ""MCEGoldServerStatus"": { ""EntID"": 7, ""Status"": 0, ""TaskTypeId"": 1 },
                ""APIMessage"": { ""Success"": 1, ""MessageCode"": 0, ""MessageText"": ""OK"" } }");
            EnterpriseInfo ei = Assert.Single(enterprise.EnterpriseInfo);
            // A single tuple comparison checks four members at once; EnableDownload arrives as the
            // number 1.
            Assert.Equal(("MCEGOLD", 1, 3, 12), (ei.ReleaseInfo.BelmeMexProductID, ei.EnableDownload, ei.ReleaseInfo.AppModeId, ei.ReleaseInfoId));
            // TaskTypeId is nullable, so the expected value is cast to int? to give both tuples
            // the same type.
            Assert.Equal((0, (int?)1), (enterprise.MCEGoldServerStatus.Status, enterprise.MCEGoldServerStatus.TaskTypeId));
            Assert.Equal(1, enterprise.APIMessage.Success);

            var package = Read<PackageInfoWebApiModel>(@"{ ""PackageInfo"": [ { ""AppModeId"": 3, ""ReleaseInfoId"": 12, ""Size"": 5,
                ""FileName"": ""MCEGold.zip"", ""ReleaseInfo"": { ""Version"": ""5.2.1"" } } ] }");
            PackageInfo pi = Assert.Single(package.PackageInfo);
            Assert.Equal(("5.2.1", "MCEGold.zip", 5), (pi.ReleaseInfo.Version, pi.FileName, pi.Size));

            // A chunk's Data travels as base64; the launcher keeps it when its hash sum equals CheckSum.
            byte[] chunk = Encoding.ASCII.GetBytes("PK\u0003\u0004x");
            // Data is sent as base64 of the chunk and CheckSum is computed with generateHashSum
            // over the same bytes, so a reader that rehashes Data gets a match; ActualLength 5
            // equals the chunk's length.
            var section = Read<PackageSectionsWebApiModel>(@"{ ""PackageSections"": { ""StartingIndex"": 0, ""ActualLength"": 5, ""FinalSection"": true,
                ""Data"": """ + Convert.ToBase64String(chunk) + @""", ""CheckSum"": """ + PackageSections.generateHashSum(chunk) + @""" } }").PackageSections;
            // The byte[] property is filled by decoding the base64 string back into the original
            // bytes.
            Assert.Equal(chunk, section.Data);
            Assert.Equal(section.CheckSum, PackageSections.generateHashSum(section.Data));
            Assert.True(section.FinalSection);
        }

        [Fact]
        public void AutoConfigurationIsUnderLowerCaseAutoConfigAndHoldsTheConfigurationTables()
        {
            // Each child element of NewDataSet becomes a table (CER, PFX), and its children become
            // columns; the byte column holds base64 text.
            string tables = "<NewDataSet><CER><byte>" + Convert.ToBase64String(new byte[] { 1, 2, 3 }) + "</byte></CER>"
                + "<PFX><Name>local.pfx</Name><byte>" + Convert.ToBase64String(new byte[] { 4 }) + "</byte></PFX></NewDataSet>";
            // The model's property is the lower-case autoConfig; Configurations is base64 of the
            // ASCII XML and becomes a byte[].
            var model = Read<AutoConfigWebApiModel>(@"{ ""autoConfig"": { ""EntId"": 7, ""EACSetup"": true, ""GMTLastUpdate"": ""2020-01-02 03:04:05"",
                ""Configurations"": """ + Convert.ToBase64String(Encoding.ASCII.GetBytes(tables)) + @""" }, ""APIMessage"": { ""Success"": 1 } }");

            // As 044 Program.CheckForAutoConfiguration reads it.
            byte[] bytes = model.autoConfig.Configurations;
            var ds = new DataSet();
            // The bytes are turned back into ASCII text, then ReadXml infers the tables from the
            // element names.
            ds.ReadXml(new StringReader(Encoding.ASCII.GetString(bytes, 0, bytes.Length)));
            // The byte column is plain text, so it is base64-decoded a second time to get the
            // certificate bytes.
            Assert.Equal(new byte[] { 1, 2, 3 }, Convert.FromBase64String(ds.Tables["CER"].Rows[0]["byte"].ToString()));
            Assert.Equal("local.pfx", ds.Tables["PFX"].Rows[0]["Name"].ToString());
            // GMTLastUpdate stays a string, exactly as sent.
            Assert.Equal("2020-01-02 03:04:05", model.autoConfig.GMTLastUpdate);
        }
    }
}
