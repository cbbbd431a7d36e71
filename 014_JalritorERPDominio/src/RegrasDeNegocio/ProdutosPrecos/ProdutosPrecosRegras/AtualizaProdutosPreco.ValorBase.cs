using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosPrecos.ProdutosPrecosRegras
{
    /// <summary>
    /// Where a price rule starts from: the base value of a product, and the finished products whose
    /// prices follow their components.
    /// </summary>
    public partial class AtualizaProdutosPreco
    {
        /// <summary>
        /// The value the rule prices the current product from. Under a component-based rule it is the
        /// sum of the product's components' values, each times its quantity in the product.
        /// </summary>
        private decimal PegarValorBaseOrigem(Parametros parametros)
        {
            if (!parametros.AtualizarPrecoComBaseComponentesProduto)
                return ValorBaseOrigem(parametros.Regra, parametros.CodProdutos, parametros.CodEmpresas);

            var componentes = _db.TAB_ProdutosComponentes
                .Where(c => c.CodProdutos == parametros.CodProdutos && c.CodComponentes != null)
                .Select(c => new { CodComponentes = c.CodComponentes.Value, Quantidade = c.Quantidade ?? 0 })
                .ToList();

            return componentes.Sum(c => ValorBaseOrigem(parametros.Regra, c.CodComponentes, parametros.CodEmpresas) * c.Quantidade);
        }

        /// <summary>
        /// One product's value of the kind the rule names (TipoValorBaseOrigem): its price in the
        /// rule's origin table; the cost, average cost or replacement cost (the quotation's net cost)
        /// of its stock row of the rule's stock type in the company; or the company's commercial or
        /// average commercial value of it. Zero when there is none.
        /// </summary>
        private decimal ValorBaseOrigem(MV_ProdutosPrecosRegras regra, int codProdutos, int codEmpresas)
        {
            switch (regra.TipoValorBaseOrigem)
            {
                case TipoValorBaseOrigem.TabelaPreco:
                    int codTabelaOrigem = regra.CodProdutosPrecosTiposOrigem ?? 0;
                    return _db.TAB_ProdutosPrecos.Where(p => p.CodProdutos == codProdutos && p.CodProdutosPrecosTipos == codTabelaOrigem)
                        .Select(p => p.Preco).FirstOrDefault() ?? 0;

                case TipoValorBaseOrigem.ValorComercial:
                case TipoValorBaseOrigem.ValorMedioComercial:
                    var valor = _db.TAB_ProdutosValorComercial.Where(v => v.CodProdutos == codProdutos && v.CodEmpresas == codEmpresas)
                        .Select(v => new { v.ValorComercial, v.ValorMedioComercial }).FirstOrDefault();
                    if (valor == null)
                        return 0;
                    return regra.TipoValorBaseOrigem == TipoValorBaseOrigem.ValorComercial ? valor.ValorComercial : valor.ValorMedioComercial;

                default:
                    var custos = _db.TAB_ProdutosEstoque
                        .Where(e => e.CodProdutos == codProdutos && e.CodEmpresas == codEmpresas && e.TipoEstoque == regra.CodTiposEstoque)
                        .OrderBy(e => e.Cod)
                        .Select(e => new { e.Custo, e.CustoMedio, e.CustoCotacaoLiquido }).FirstOrDefault();
                    if (custos == null)
                        return 0;
                    if (regra.TipoValorBaseOrigem == TipoValorBaseOrigem.CustoMedio)
                        return custos.CustoMedio ?? 0;
                    if (regra.TipoValorBaseOrigem == TipoValorBaseOrigem.CustoReposicao)
                        return custos.CustoCotacaoLiquido ?? 0;
                    return custos.Custo ?? 0;
            }
        }

        /// <summary>
        /// The finished products made from any of the given products (their TAB_ProdutosComponentes
        /// rows), as the pricing reads them, so that component-based rules re-price them.
        /// </summary>
        private List<MV_ProdutosAtualizar> PegarProdutosFinal(List<MV_ProdutosAtualizar> produtos, int codEmpresas)
        {
            var codComponentes = produtos.Select(p => (int?)p.CodProdutos).Distinct().ToList();
            var codFinais = _db.TAB_ProdutosComponentes
                .Where(c => codComponentes.Contains(c.CodComponentes) && c.CodProdutos != null)
                .Select(c => c.CodProdutos.Value).Distinct().ToList();

            var finais = new List<MV_ProdutosAtualizar>();
            foreach (int codProdutos in codFinais)
                finais.AddRange(PegarProdutos(new Parametros { CodEmpresas = codEmpresas, CodProdutos = codProdutos }));

            return finais;
        }
    }
}
