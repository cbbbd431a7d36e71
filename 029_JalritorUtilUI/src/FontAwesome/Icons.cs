/*
 * Catalogue of icons in which each property builds a new Icon on every read, so a caller that
 * changes the returned object leaves later reads untouched.
 */
using Jalritor.Util.UI.FontAwesome.Entidades;

namespace Jalritor.Util.UI.FontAwesome
{
    public static class Icons
	{
		public static Icon Minus
		{
			get
			{
				return new Icon
				{
					Name = "Minus",
					Code = "F068",
					Unicode = "\uF068"
				};
			}
		}
		public static Icon Plus
		{
			get
			{
				return new Icon
				{
					Name = "Plus",
					Code = "F067",
					Unicode = "\uF067"
				};
			}
		}
	}
}
