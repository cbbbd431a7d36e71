using System;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    /// <summary>
    /// The screen theme the signed-in user chose (light or dark), kept by the web host in the
    /// Skin cookie; light when there is no request or no choice.
    /// </summary>
    public class Skin
    {
        public enum TipoLayoutEnum
        {
            Light = 1,
            Dark = 2
        }

        public const string NomeCookie = "Skin";

        public TipoLayoutEnum RetornaTipoLayout()
        {
            var cookie = HttpContext.Current?.Request.Cookies[NomeCookie];
            TipoLayoutEnum tipoLayout;
            if (cookie != null && Enum.TryParse(cookie.Value, true, out tipoLayout) && Enum.IsDefined(typeof(TipoLayoutEnum), tipoLayout))
                return tipoLayout;
            return TipoLayoutEnum.Light;
        }
    }
}
