/*
 * Registers a style bundle served at "~/Main/Css" that contains only main.css.
 */
using System.Web;
using System.Web.Optimization;

namespace ExportExcel.App_Start
{
    public class BundleConfig
    {
        public static void RegisterBundles(BundleCollection bundles)
        {
            bundles.Add(new StyleBundle("~/Main/Css").Include(
                        "~/Content/Css/main.css"));
        }
    }
}
