using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de Tipo de Operação do Adiantamento
    /// </summary>
    public enum AdiantamentosTipoOperacao
    {

        /// <summary>
        /// The source document the advance is tied to.
        /// </summary>
        [Description("Pré-Venda")]
        PreVenda = 1,

        [Description("Pedido")]
        Pedido = 2,

    }
}
