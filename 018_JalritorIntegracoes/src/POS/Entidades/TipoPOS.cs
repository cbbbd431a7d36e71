using System.ComponentModel;

namespace Jalritor.Integracoes.POS.Entidades
{
    /// <summary>
    /// Payment terminal integration a card brand or checkout device uses; the PDV keeps the number
    /// in its device and card brand tables.
    /// </summary>
    public enum TipoPOS
    {
        [Description("Stone")]
        Stone = 1,
        [Description("Vero (Banrisul)")]
        VeroBanrisul = 2,
        [Description("Devolo POS")]
        DevoloPOS = 3
    }
}
