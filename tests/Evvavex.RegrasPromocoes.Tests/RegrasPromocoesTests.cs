/*
 * Tests RegrasPromocoes.RetornaRegrasPromocoes on one item of 12 units of product 10, against
 * active rules for that product valid from yesterday to tomorrow. It covers choosing among
 * quantity tiers and the promotional balance obtained from the BuscaQuantidadeVendida event. It
 * also covers skipping that balance check with ValidarQuantidadeItens.Nao, the maximum payment
 * term, and a price-table rule alongside a rule for another product.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.RegrasPromocoes.Entidades;
using Evvavex.RegrasPromocoes.Util;
using Xunit;

namespace Evvavex.RegrasPromocoes.Tests
{
    public class RegrasPromocoesTests
    {
        private static Regras Regra(int cod, decimal quantidadeMinima, decimal percentual)
        {
            return new Regras
            {
                Cod = cod, CodProdutos = 10, Ativo = true, DataInicial = DateTime.Today.AddDays(-1), DataFinal = DateTime.Today.AddDays(1),
                QuantidadeMinima = quantidadeMinima, PercentualDescontoUnitario = percentual
            };
        }

        /// <summary>
        /// Static and shared by the tests; 12 units falls between the 10- and 20-unit tiers used
        /// below.
        /// </summary>
        private static readonly List<Itens> Itens = new List<Itens> { new Itens { ChaveRegistro = 1, CodProdutos = 10, Quantidade = 12, DescricaoProduto = "Semente" } };

        [Fact]
        public void AplicaAFaixaDeMaiorQuantidadeAtingida()
        {
            // The tiers need 5, 10 and 20 units; 12 reaches the first two, and the higher one
            // reached, rule 2 at 10%, wins.
            var regras = new List<Regras> { Regra(1, 5, 5), Regra(2, 10, 10), Regra(3, 20, 20) };

            var retorno = new RegrasPromocoes().RetornaRegrasPromocoes(Itens, regras, DateTime.MinValue, Enumerados.ValidarQuantidadeItens.Validar).Single();

            Assert.Equal(2, retorno.CodRegrasPromocoes);
            Assert.Equal(10, retorno.PercentualDescontoRegraPromocao);
        }

        [Fact]
        public void SemSaldoNaRegraOItemFicaSemDesconto()
        {
            var regra = Regra(2, 10, 10);
            regra.QuantidadeItensPromocionais = 15;
            var regrasPromocoes = new RegrasPromocoes();
            // The handler reports 10 already sold, leaving 15 - 10 = 5 promotional units, fewer
            // than the 12 requested.
            regrasPromocoes.BuscaQuantidadeVendida += (s, e) => e.QuantidadeVendida = 10;

            var retorno = regrasPromocoes.RetornaRegrasPromocoes(Itens, new List<Regras> { regra }, DateTime.MinValue, Enumerados.ValidarQuantidadeItens.Validar).Single();

            // No rule is applied; the rule that ran out is reported separately, with its balance
            // in the message.
            Assert.Equal(0, retorno.CodRegrasPromocoes);
            Assert.Equal(2, retorno.CodRegrasPromocoesItemSemSaldo);
            Assert.Contains("Saldo da regra: 5.", retorno.MensagemItemSemSaldo);
        }

        [Fact]
        public void VendaConfirmadaPeloPdvSemSaldoMantemODesconto()
        {
            var regra = Regra(2, 10, 10);
            regra.QuantidadeItensPromocionais = 15;
            var regrasPromocoes = new RegrasPromocoes();
            regrasPromocoes.BuscaQuantidadeVendida += (s, e) => e.QuantidadeVendida = 10;

            // Same shortage, but Nao skips the balance check, so rule 2 still applies.
            var retorno = regrasPromocoes.RetornaRegrasPromocoes(Itens, new List<Regras> { regra }, DateTime.MinValue, Enumerados.ValidarQuantidadeItens.Nao).Single();

            Assert.Equal(2, retorno.CodRegrasPromocoes);
        }

        [Fact]
        public void ParcelaAlemDoPrazoMaximoRecusaAPromocao()
        {
            var regra = Regra(2, 10, 10);
            regra.PrazoMaximo = 30;

            // A date 45 days ahead exceeds the 30-day PrazoMaximo; Assert.Throws requires exactly
            // Exception, not a subtype.
            Assert.Throws<Exception>(() => new RegrasPromocoes().RetornaRegrasPromocoes(Itens, new List<Regras> { regra }, DateTime.Today.AddDays(45), Enumerados.ValidarQuantidadeItens.Validar));
        }

        [Fact]
        public void RegraPorTabelaDePrecoNaoAplicaARegraDeOutroProduto()
        {
            var itens = new List<Itens> { new Itens { ChaveRegistro = 1, CodProdutos = 10, CodProdutosPrecosTipos = 1, Quantidade = 5, DescricaoProduto = "Semente" } };
            var daTabela = Regra(1, 1, 5);
            // Rule 1 matches by price table 1 alone, with no product or group.
            daTabela.CodProdutos = 0; daTabela.CodProdutosGrupos = 0; daTabela.CodProdutosPrecosTipos = 1;
            var deOutroProduto = Regra(2, 2, 30);
            deOutroProduto.CodProdutos = 20; deOutroProduto.CodProdutosGrupos = 0; deOutroProduto.CodProdutosPrecosTipos = 1;

            // The item meets rule 2's 2-unit minimum and shares its price table, yet rule 2 names
            // product 20, so only rule 1 at 5% applies.
            var retorno = new RegrasPromocoes().RetornaRegrasPromocoes(itens, new List<Regras> { daTabela, deOutroProduto }, DateTime.MinValue, Enumerados.ValidarQuantidadeItens.Validar).Single();

            Assert.Equal(1, retorno.CodRegrasPromocoes);
            Assert.Equal(5, retorno.PercentualDescontoRegraPromocao);
        }
    }
}
