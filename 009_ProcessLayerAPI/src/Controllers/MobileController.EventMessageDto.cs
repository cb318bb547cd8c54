/*
 * Declares a data-transfer object for an event message with three string properties: a title, the
 * message text and the event time held as text.
 */
using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using ProcessLayerAPI.Models;
using ProcessLayerAPI.Utils;
using System.Data.SqlClient;
using System.Net.Http;
using System.Runtime.CompilerServices;
using System.Web;
using System.Web.Http;
using System.Web.WebSockets;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
    }

    public class EventMessageDto
    {
        public string Title { get; set; }
        public string Message { get; set; }
        public string GmtEvent { get; set; }
    }
}
