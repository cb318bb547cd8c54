#pragma warning disable IDE0060

using Newtonsoft.Json;
using ProcessLayerDef.TimeSeries;
using System.Security.Cryptography;

namespace belmemex.processlayer.timeseries
{
    public partial class TimeSeries_interface
    {
    }
}
