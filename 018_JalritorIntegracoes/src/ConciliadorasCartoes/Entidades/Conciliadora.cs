using System.ComponentModel;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    /// <summary>
    /// Card reconciliation service an access configuration is for.
    /// </summary>
    public enum Conciliadora
    {
        [Description("Stone")]
        Stone = 1,
        [Description("Conciltec")]
        Conciltec = 2,
        [Description("Boa Vista")]
        BoaVista = 3,
        [Description("Bin")]
        Bin = 4
    }
}
