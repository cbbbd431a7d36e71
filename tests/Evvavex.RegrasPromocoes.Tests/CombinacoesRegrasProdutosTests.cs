/*
 * Checks the product combinations from CombinacoesRegrasProdutos as (product, price type) flags. A
 * rule with product 10 and price type 2 yields product with price type before product alone.
 */
using System.Collections.Generic;
using System.Linq;
using Evvavex.RegrasPromocoes;
using Evvavex.RegrasPromocoes.Entidades;
using Xunit;

namespace Evvavex.RegrasPromocoes.Tests
{
    public class CombinacoesRegrasProdutosTests
    {
        [Fact]
        public void ProdutoComTipoDePrecoVemAntesDoProdutoSozinho()
        {
            var regras = new List<Regras> { new Regras { CodProdutos = 10, CodProdutosPrecosTipos = 2 } };

            var combinacoes = new CombinacoesRegrasProdutos().RetornaRegrasCombinacoesProduto(regras);

            Assert.Equal(new[] { (1, 1), (1, 0) }, combinacoes.Select(c => ((int)c.CodProdutos, (int)c.CodProdutosPrecosTipos)));
        }

        [Fact]
        public void SemRegraDeProdutoNaoHaCombinacao()
        {
            // A price type without a product code (0) produces no combination at all.
            var regras = new List<Regras> { new Regras { CodProdutos = 0, CodProdutosPrecosTipos = 2 } };

            Assert.Empty(new CombinacoesRegrasProdutos().RetornaRegrasCombinacoesProduto(regras));
        }
    }
}
