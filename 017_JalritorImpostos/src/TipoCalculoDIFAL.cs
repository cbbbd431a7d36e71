using System.ComponentModel;

namespace Jalritor.Impostos
{
    /// <summary>
    /// Values start at 1, so default(TipoCalculoDIFAL) is 0 and matches no option. The values are
    /// those the ERP stores for the rule; Normal, Por_Fora and Difal_Brinodor are the names the
    /// calculation reads them under.
    /// </summary>
    public enum TipoCalculoDIFAL
    {
        [Description("Por Fora/Base Única")]
        PorForaBaseUnica = 1,
        [Description("Por Dentro/Base Dupla")]
        PorDentroBaseDupla = 2,
        [Description("Portaria Sefaz N° 367/2016 (SE)")]
        PortariaSefazSE = 3,
        /// <summary>Difference of rates on a single base.</summary>
        [Description("Por Fora/Base Única")]
        Normal = PorForaBaseUnica,
        /// <summary>Interstate ICMS taken out, base grossed up by the internal rate.</summary>
        [Description("Por Dentro/Base Dupla")]
        Por_Fora = PorDentroBaseDupla,
        /// <summary>Base grossed up by internal rate plus FCP minus interstate rate.</summary>
        [Description("Portaria Sefaz N° 367/2016 (SE)")]
        Difal_Brinodor = PortariaSefazSE,
    }
}
