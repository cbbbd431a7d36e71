/*
 * Moves ASP.NET page view state off the client into server storage when a configuration switch and
 * an access-mode cookie allow it. On save, the state is stored under a key built from the session
 * ID, raw URL and current ticks. It goes either into the application Cache, expiring after the
 * session timeout, or into a per-session DataTable capped at a configured row count, and only the
 * key goes to the browser in a hidden field. On postback, the key is read from the form and the
 * state is fetched from the same store; when the check fails, both overrides use the standard
 * behaviour.
 */
using System;
using System.Web;
using System.Data;
using System.Web.UI;
using System.Diagnostics;
using System.Configuration;

namespace Jalritor.Util.UI.Controls
{
	/// <summary>
	/// Classe Base para formulários
	/// </summary>
	public class Page :  System.Web.UI.Page 
	{
		/// <summary>
		/// Save and load must see the same ViewStateStore setting and ServerSideViewState result
		/// across requests, or the key written here is not found on load.
		/// </summary>
		protected override void SavePageStateToPersistenceMedium(object viewState)
		{
			if (ServerSideViewState())
            {
				string strKey = null;
                Debug.WriteLine(Session.SessionID);
                // Appending ticks gives each render its own key, so older states of the same URL
                // stay available until they expire or are evicted.
                strKey = "VIEWSTATE_" + Session.SessionID + "_" + Request.RawUrl + "_" + DateTime.Now.Ticks; 

                // Any value other than CACHE (case-insensitive) selects the session table.
                if (ConfigurationManager.AppSettings["ViewStateStore"].ToUpper() == "CACHE")
                {
                    Cache.Add(strKey, viewState, null, DateTime.Now.AddMinutes(Session.Timeout), System.Web.Caching.Cache.NoSlidingExpiration, System.Web.Caching.CacheItemPriority.Normal, null);
                }
                else
                {
                    DataTable objPageStateTable = null;
                    DataRow objRow = null;
                    // The table is built on first use in a session, with VSKey as primary key so
                    // Rows.Find can look up states.
                    if ((Session["__VSDataTable"] == null))
                    {
                        DataColumn[] PrimaryKeyColumns = new DataColumn[1];
                        DataColumn Column = null;
                        objPageStateTable = new DataTable("VState");
                        Column = new DataColumn("VSKey", typeof(string));
                        objPageStateTable.Columns.Add(Column);
                        PrimaryKeyColumns[0] = Column;
                        objPageStateTable.PrimaryKey = PrimaryKeyColumns;
                        Column = new DataColumn("VSData", typeof(object));
                        objPageStateTable.Columns.Add(Column);
                        Column = new DataColumn("DateTime", typeof(DateTime));
                        objPageStateTable.Columns.Add(Column);
                    }
                    else
                    {
                        objPageStateTable = (DataTable)System.Web.HttpContext.Current.Session["__VSDataTable"];
                    }
                    // Because keys carry ticks, this lookup usually misses and a new row is added.
                    objRow = objPageStateTable.Rows.Find(strKey);
                    if ((objRow != null))
                    {
                        objRow["VsData"] = viewState;
                    }
                    else
                    {
                        objRow = objPageStateTable.NewRow();
                        objRow["VSKey"] = strKey;
                        objRow["VsData"] = viewState;
                        objRow["DateTime"] = DateTime.Now;
                        objPageStateTable.Rows.Add(objRow);
                    }
                    // Once the row count exceeds ViewStateTableSize, one row, the first in the
                    // table, is deleted per save; with a size of 10, the eleventh save removes the
                    // earliest row.
                    if (Convert.ToInt16(ConfigurationManager.AppSettings["ViewStateTableSize"]) < objPageStateTable.Rows.Count)
                    {
                        Debug.WriteLine("Deleting ViewState Created On " + objRow[2] + ",ID " + objRow[0]);
                        objPageStateTable.Rows[0].Delete();
                    }
                    // Reassigning stores the table in session on the first save, when it was only
                    // created locally.
                    Session["__VSDataTable"] = objPageStateTable;
                }


				// Only this key reaches the client, and load reads it back from the posted form.
				ClientScript.RegisterHiddenField("__VIEWSTATE_KEY", strKey);
			}
		    else
		    {
				base.SavePageStateToPersistenceMedium(viewState);
			}
		}


		protected override object LoadPageStateFromPersistenceMedium()
		{
			if (ServerSideViewState())
			{
				string strKey = null;
				strKey = HttpContext.Current.Request.Form["__VIEWSTATE_KEY"];

                if (ConfigurationManager.AppSettings["ViewStateStore"].ToUpper() == "CACHE")
                {
                    // A key whose prefix names a different session ID yields no state rather than
                    // another session's cache entry.
                    if (strKey != null && !strKey.StartsWith("VIEWSTATE_" + Session.SessionID + "_", StringComparison.Ordinal))
                    {
                        return null;
                    }
                    return Cache[strKey];
                }
                else
                {
                    DataTable objPageStateTable = null;
                    DataRow objRow = null;
                    objPageStateTable = (DataTable)Session["__VSDataTable"];
                    // With no table in session, an empty one is built so Find returns no row
                    // instead of failing.
                    if ((objPageStateTable == null))
                    {
                        DataColumn[] PrimaryKeyColumns = new DataColumn[1];
                        DataColumn Column = null;
                        objPageStateTable = new DataTable("VState");
                        Column = new DataColumn("VSKey", typeof(string));
                        objPageStateTable.Columns.Add(Column);
                        PrimaryKeyColumns[0] = Column;
                        objPageStateTable.PrimaryKey = PrimaryKeyColumns;
                        Column = new DataColumn("VSData", typeof(object));
                        objPageStateTable.Columns.Add(Column);
                        Column = new DataColumn("DateTime", typeof(DateTime));
                        objPageStateTable.Columns.Add(Column);
                    }
                    objRow = objPageStateTable.Rows.Find(strKey);
                    // A missing entry redirects to the page's own path with "_aspx" turned into
                    // ".aspx"; Response.Redirect ends the response, so the return below is not
                    // reached then.
                    if ((objRow == null))
                    {
                        Response.Redirect((AppRelativeVirtualPath.Replace("_aspx", ".aspx")));
                    }
                    return objRow["VsData"];
                }
			}
			else
			{
				return base.LoadPageStateFromPersistenceMedium();
			}
		}

        /// <summary>
        /// True only when ServerSideViewState is "TRUE" in any case and the FormaAcesso cookie
        /// holds the string form of the Internet access mode's id.
        /// </summary>
        private bool ServerSideViewState()
        {
            bool result = false;

            var setting = ConfigurationManager.AppSettings["ServerSideViewState"];

            if (setting != null)
                if (ConfigurationManager.AppSettings["ServerSideViewState"].ToUpper() == "TRUE" && CookieHelper.ValorCookie(Cookie.FormaAcesso) == EnumHelper.RetornaIdDoEnumeradoInt(FormaAcesso.Internet, typeof(FormaAcesso)).ToString())
                    result = true;

            return result;
        }
	}
}
