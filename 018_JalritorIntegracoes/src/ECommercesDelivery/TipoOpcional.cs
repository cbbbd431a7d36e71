using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery
{
    /// <summary>
    /// Kind of a product option (complement) group; its number is kept with each option of an order item.
    /// </summary>
    public enum TipoOpcional
    {
        [Description("Normal")]
        Normal = 0,
        [Description("Adicional")]
        Adicional = 1,
        [Description("Pizza - Sabores")]
        PizzaSabores = 2,
        [Description("Pizza - Sabor salgado")]
        PizzaSaborSalgado = 3,
        [Description("Pizza - Sabor doce")]
        PizzaSaborDoce = 4,
        [Description("Pizza - Massa")]
        PizzaMassa = 5,
        [Description("Pizza - Borda")]
        PizzaBorda = 6
    }
}
