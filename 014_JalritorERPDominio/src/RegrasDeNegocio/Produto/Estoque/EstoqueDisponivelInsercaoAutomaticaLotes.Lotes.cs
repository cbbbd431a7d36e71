// The lots the automatic lot insertion takes from.
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque
{
    public partial class EstoqueDisponivelInsercaoAutomaticaLotes
    {
        /// <summary>
        /// The product's lots with stock in the company, in the stock types of the available
        /// stock's formula: those that expire first come first (lots without a date last), then
        /// by lot.
        /// </summary>
        private List<MV_EstoqueDisponivelLotes> RetornaEstoqueDisponivelLotes(int codProdutos, int codEmpresas)
        {
            List<int> tiposEstoque = new EstoqueDisponivel(_db).RetornaTiposEstoques();
            var lotes = (from est in _db.TAB_ProdutosEstoque
                         where est.CodProdutos == codProdutos
                               && est.CodEmpresas == codEmpresas
                               && tiposEstoque.Contains(est.TipoEstoque ?? 0)
                               && est.Lote != null && est.Lote != ""
                               && est.EstoqueAtual > 0
                         from det in _db.TAB_ProdutosLotesDetalhes.Where(d => d.CodProdutos == est.CodProdutos && d.Lote == est.Lote).DefaultIfEmpty()
                         select new MV_EstoqueDisponivelLotes
                         {
                             CodProdutosEstoque = est.Cod,
                             Lote = est.Lote,
                             Quantidade = est.EstoqueAtual ?? 0,
                             Validade = det.Validade
                         }).ToList();
            return lotes.GroupBy(l => l.CodProdutosEstoque).Select(g => g.First())
                        .OrderBy(l => l.Validade ?? DateTime.MaxValue).ThenBy(l => l.Lote).ToList();
        }
    }
}
