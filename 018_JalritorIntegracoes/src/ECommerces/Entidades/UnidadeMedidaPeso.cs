using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Weight unit of the products sent to a store; zero means not informed.
    /// </summary>
    public enum UnidadeMedidaPeso
    {
        [Description("Não informado")]
        NaoInformado = 0,
        [Description("Gramas")]
        Gramas = 1,
        [Description("KG")]
        KG = 2
    }
}
