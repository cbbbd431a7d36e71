using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes.Entidades
{
    /// <summary>
    /// The advance-payment settings grid's filter: the operation, the order type (orders only) and
    /// the payment forms (none chosen: all).
    /// </summary>
    public class MV_Filtros
    {
        public AdiantamentosTipoOperacao TipoOperacao { get; set; }
        public AdiantamentosTipoPedido? TipoPedido { get; set; }
        public List<int> CodFormasPagamento { get; set; }
    }
}
