/*
 * Checks that CombinacoesRegrasGrupos builds only criteria the rules fill, as (group, brand, price
 * type) flags. With a group code in one rule and a brand code in another, it yields group with
 * brand, then group alone, then brand alone, and price type never appears.
 */
using System.Collections.Generic;
using System.Linq;
using Evvavex.RegrasPromocoes;
using Evvavex.RegrasPromocoes.Entidades;
using Xunit;

namespace Evvavex.RegrasPromocoes.Tests
{
    public class CombinacoesRegrasGruposTests
    {
        [Fact]
        public void SoCriteriosPreenchidosDoMaisEspecificoAoMenos()
        {
            var regras = new List<Regras> { new Regras { CodProdutosGrupos = 3 }, new Regras { CodProdutosMarcas = 4 } };

            var combinacoes = new CombinacoesRegrasGrupos().RetornaRegrasCombinacoesGrupos(regras);

            Assert.Equal(new[] { (1, 1, 0), (1, 0, 0), (0, 1, 0) },
                combinacoes.Select(c => ((int)c.CodProdutosGrupos, (int)c.CodProdutosMarcas, (int)c.CodProdutosPrecosTipos)));
        }
    }
}
