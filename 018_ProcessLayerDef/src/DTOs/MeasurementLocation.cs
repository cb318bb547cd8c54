/*
 * Describes a measurement location for JSON together with the types it contains: a unit quantity,
 * a list of single measurements and optional triggered regions, each region carrying a region
 * type. Every member starts allocated except triggeredRegions, which is omitted while null, and
 * SingleDataMeasurement.data, which starts null.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class MeasurementLocation {
        public string UUID = "";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();
        public DashboardType type = new DashboardType();
        public UOMQuantity UOMQuantity = new UOMQuantity();
        public List<SingleDataMeasurement> measurements = new List<SingleDataMeasurement>();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<MeasurementLocationTriggeredRegion> triggeredRegions = null;

        public MeasurementLocation() {	}
    }

    public class MeasurementLocationTriggeredRegion {
        public RegionType regionType = new RegionType();

        public MeasurementLocationTriggeredRegion() {}
    }

    public class RegionType {
        public String UUID = "";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();

        public RegionType() {}
    }

    public class SingleDataMeasurement {
        /// <summary>
        /// Not marked to ignore nulls, so an unset value is written as null; the DTO ValueContent
        /// constructors each fill just one kind of value.
        /// </summary>
        public ValueContent data;
        public String NornevioDeclaredTypeName8 = "SingleDataMeasurement";
        public String UUID = "";
        public CCOMDateTime recorded = new CCOMDateTime();
        public InfoSource infoSource = new InfoSource();

        public SingleDataMeasurement() {	}
    }

    public class UOMQuantity {
        public String UUID = "";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();

        public UOMQuantity() {	}
    }
}
