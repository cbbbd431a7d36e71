using System.Web;

namespace Jalritor.Util.UI
{
    /// <summary>
    /// Classse Helper para acesso a mobile
    /// </summary>
    public static class MobileHelper
    {
        /// <summary>
        /// Método para avaliar se o acesso é mobile
        /// </summary>
        public static bool RenderizarMobile(HttpRequest Request)
        {
            string userAgent = Request.UserAgent?.ToLower();

            if (string.IsNullOrEmpty(userAgent) == false)
            {  // Determine if device is mobile or desktop
                if (Request.Browser.IsMobileDevice || userAgent.Contains("iphone") || userAgent.Contains("blackberry") || userAgent.Contains("mobile") || userAgent.Contains("windows ce") || userAgent.Contains("opera mini") || userAgent.Contains("palm"))
                {  // Render device is mobile layout   
                    return true;
                }
                else
                {   // Render device is desktop layout 
                    return false;
                }
            }

            return false;
        }
    }
}
