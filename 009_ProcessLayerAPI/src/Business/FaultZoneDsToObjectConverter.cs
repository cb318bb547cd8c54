/*
 * Declares a converter class that has no members or behavior.
 */
using ProcessLayerAPI.Models;
using System.Runtime.Remoting.Proxies;
using System.Web;
using System.Xml.Serialization;

namespace ProcessLayerAPI.Business
{
    public class FaultZoneDsToObjectConverter
    {
    }
}
