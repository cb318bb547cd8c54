using System.Web.Http;

namespace ProcessLayerAPI
{
    /// <summary>
    /// The Web API's routes: the controllers' own attribute routes ([RoutePrefix]/[Route]) and the convention route
    /// api/{controller}/{id} for the controllers without them.
    /// </summary>
    public static class WebApiConfig
    {
        public static void Register(HttpConfiguration config)
        {
            config.MapHttpAttributeRoutes();

            config.Routes.MapHttpRoute(
                name: "DefaultApi",
                routeTemplate: "api/{controller}/{id}",
                defaults: new { id = RouteParameter.Optional }
            );
        }
    }
}
