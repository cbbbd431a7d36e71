using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador do Status das pré-vendas na rota de vendas
    /// </summary>
    public enum AgendamentoStatusPreVenda
    {
        [Description("Todos")]
        Todos = 0,
        [Description("Faturadas")]
        Faturadas = 1,
        [Description("Não Faturadas")]
        NaoFaturadas = 2
    }
}
