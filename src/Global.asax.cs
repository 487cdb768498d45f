/*
 * Starts the MVC application: URLs are routed as controller/action/id, defaulting to the
 * ExportExcel controller's Index action, and BundleConfig then registers its bundles into the
 * global bundle table.
 */
using System.Web;
using System.Web.Mvc;
using System.Web.Optimization;
using System.Web.Routing;
using ExportExcel.App_Start;

namespace ExportExcel
{
    public class MvcApplication : HttpApplication
    {
        protected void Application_Start()
        {
            RouteTable.Routes.MapRoute("Default", "{controller}/{action}/{id}",
                new { controller = "ExportExcel", action = "Index", id = UrlParameter.Optional });
            BundleConfig.RegisterBundles(BundleTable.Bundles);
        }
    }
}
