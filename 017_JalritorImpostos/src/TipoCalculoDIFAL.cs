using System.ComponentModel;

namespace Jalritor.Impostos
{
    /// <summary>
    /// Values start at 1, so default(TipoCalculoDIFAL) is 0 and matches neither option.
    /// </summary>
    public enum TipoCalculoDIFAL
    {
        [Description("Por Fora/Base Única")]
        PorForaBaseUnica = 1,
        [Description("Por Dentro/Base Dupla")]
        PorDentroBaseDupla = 2,
    }
}
