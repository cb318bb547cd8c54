/*
 * Models an asset's test setup: TestSetupObj lists attributes, each with a type and a value whose
 * unit has its own type record, and TestSetupProbe ties a probe to a test type, asset section and
 * tech class. TechClassType lives in ProcessLayerDef so Measurement and probes share it.
 */
using System;
using System.Collections.Generic;

namespace ProcessLayerDef.TestSetup
{
    public class TestSetupObj
    {
        /// <summary>
        /// Null until assigned; nothing here creates the list.
        /// </summary>
        public List<TestSetupAttribute> oTestSetupAttribute;
    }

    public class TestSetupAttribute
    {
        public Guid UUID;
        public string TSID;
        public string Tag;
        public string ShortTag;
        /// <summary>
        /// Text, as are Order and the value, so numeric use needs parsing.
        /// </summary>
        public string Decimal;
        public string Order;

        public TestSetupType TSType;
        public TestSetupValueContent TSValueContent;
    }

    public class TestSetupType
    {
        public Guid UUID;
        public string TSNCID;
        public string ValueClass;
    }

    public class TestSetupValueContent
    {
        public string value;
        public TestSetupUnitType TSUnitType;
    }

    public class TestSetupUnitType
    {
        public Guid UUID;
        public string Tag;
        public string BELMEMEXTag;
    }


    public class TestSetupProbe
    {
        public Guid UUID;
        public string ProbeID;
        public string Tag;

        public TestSetupTestType TSTestType;
        public TestSetupAssetSectionType TSAssetSectionType;
        public TechClassType oTechClassType;
    }

    public class TestSetupTestType
    {
        public Guid UUID;
        public string TestTypeID;
    }


    public class TestSetupAssetSectionType
    {
        public Guid UUID;
        public string AssetSectionID;
    }
}

namespace ProcessLayerDef
{
    public class TechClassType
    {
        public Guid UUID;
        public string TechClassID;
        public string Tag;
    }
}
