using Evvavex.RegrasPromocoes.Entidades;
using System.Collections.Generic;
using System.Linq;

namespace Evvavex.RegrasPromocoes
{
    /// <summary>
    /// Builds the product-level flag pairs (product, price type), which are kept separate from the
    /// group combinations.
    /// </summary>
    public class CombinacoesRegrasProdutos
    {
        private List<MV_RegrasCombinacoesProdutos> _regrasCombinacoesProdutos;

        public CombinacoesRegrasProdutos()
        { }

        /// <summary>
        /// Retorna uma lista de regras de promoções dos grupos de produtos possíveis na busca apenas de regras de promoções do tipo produto.
        /// </summary>
        /// <param name="regras">Lista de regras de promocoes</param>
        /// <returns>Lista de regras de promocoes</returns>
        public List<MV_RegrasCombinacoesProdutos> RetornaRegrasCombinacoesProduto(List<Regras> regras)
        {
            _regrasCombinacoesProdutos = new List<MV_RegrasCombinacoesProdutos>();
            GeraCombinacoesRegrasPromocaoProduto();
            RemoveRegrasDesnecessarias(regras);
            OrdenaRegrasPromocoes();

            return _regrasCombinacoesProdutos;
        }

        /// <summary>
        /// Gera todas as possibilidades de regras de promoções do produto.
        /// </summary>
        private void GeraCombinacoesRegrasPromocaoProduto()
        {
            // Only pairs with the product flag set are generated: product with price type, then
            // product alone. A pair without the product flag never exists here.
            _regrasCombinacoesProdutos.Add(new MV_RegrasCombinacoesProdutos()
            {
                CodProdutos = 1,
                CodProdutosPrecosTipos = 1
            });
            _regrasCombinacoesProdutos.Add(new MV_RegrasCombinacoesProdutos()
            {
                CodProdutos = 1,
                CodProdutosPrecosTipos = 0
            });
        }

        /// <summary>
        /// Remove regras de promocoes do tipo produto que não devem existir.
        /// </summary>
        /// <param name="regrasPromocoes">Lista de regras de promocoes</param>
        private void RemoveRegrasDesnecessarias(List<Regras> regrasPromocoes)
        {
            // If no rule names a product, both pairs are removed and the result is empty.
            if (regrasPromocoes.Where(x => x.CodProdutos > 0).FirstOrDefault() == null)
                _regrasCombinacoesProdutos.RemoveAll(x => x.CodProdutos == 1);

            // Without any rule using a price type, only the product-only pair (1, 0) remains.
            if (regrasPromocoes.Where(x => x.CodProdutosPrecosTipos > 0).FirstOrDefault() == null)
                _regrasCombinacoesProdutos.RemoveAll(x => x.CodProdutosPrecosTipos == 1);
        }

        /// <summary>
        /// Ordena regras de promocoes.
        /// </summary>
        private void OrdenaRegrasPromocoes()
        {
            // Descending order keeps (1, 1) ahead of (1, 0), so product plus price type is
            // searched before product alone.
            _regrasCombinacoesProdutos = _regrasCombinacoesProdutos.OrderByDescending(x => x.CodProdutos)
                                                                                                           .ThenByDescending(x => x.CodProdutosPrecosTipos)
                                                                                                           .ToList();
        }
    }
}
