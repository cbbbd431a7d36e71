/*
 * Declares an internal enum naming two template kinds.
 */
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using Telerik.Web.UI;
using Jalritor.Util.UI.Controls;


namespace Jalritor.Util.UI.Controls
{
    enum TipoTemplate
    {
        /// <summary>
        /// Starting at 1 leaves the default value 0 matching no member.
        /// </summary>
        Header = 1,
        Item = 2
    }
}
