using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de Origem das Classificações
    /// </summary>
    public enum ClassificacaoOrigem
    {
        /// <summary>
        /// Data de Origem do Faturamento
        /// </summary>
        [Description("Faturamento")]
        Faturamento = 1,
        /// <summary>
        /// Data de Origem dos Recebimentos
        /// </summary>
        [Description("Recebimentos")]
        Recebimentos = 2
    }
}
