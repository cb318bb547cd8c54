using System.Web;
using System.Web.Hosting;
using System.Web.Http;

namespace ProcessLayerAPI
{
    /// <summary>
    /// The site's start (Global.asax): the settings under bin\files of the site's folder (refObjects), then the routes.
    /// </summary>
    public class WebApiApplication : HttpApplication
    {
        protected void Application_Start()
        {
            refObjects.initializeRefObjects(HostingEnvironment.ApplicationPhysicalPath);
            GlobalConfiguration.Configure(WebApiConfig.Register);
        }
    }
}
