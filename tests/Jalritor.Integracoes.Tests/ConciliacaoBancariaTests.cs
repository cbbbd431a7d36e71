/*
 * Tests the Sicoob bank-statement fetch: one token request with the client id in a form-style
 * body, then one statement request per calendar month of the period, each with the bearer token.
 * The stub answers every statement route with the same two transactions. The period 20 January to
 * 10 February therefore spans two months and yields four entries.
 */
using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.Integracoes.ConciliacaoBancaria.Entidades;
using Xunit;

namespace Jalritor.Integracoes.Tests
{
    public class ConciliacaoBancariaTests
    {
        /// <summary>
        /// One debit of 12.50 and one credit of 100.00, both with their values given as strings.
        /// The debit is expected back as a negative amount.
        /// </summary>
        private const string Extrato = "{\"resultado\":{\"transacoes\":[" +
            "{\"tipo\":\"DEBITO\",\"valor\":\"12.50\",\"dataLote\":\"2024-01-22T00:00:00\",\"descricao\":\"Tarifa\",\"numeroDocumento\":\"77\"}," +
            "{\"tipo\":\"CREDITO\",\"valor\":\"100.00\",\"dataLote\":\"2024-01-23T00:00:00\",\"descricao\":\"Pix recebido\",\"numeroDocumento\":\"78\"}]}}";

        [Fact]
        public void BuscarExtrato_Sicoob_TakesATokenAndReadsEachMonthOfThePeriod()
        {
            using (var servidor = new ServidorLocal((metodo, caminho) => caminho.StartsWith("/token")
                ? Tuple.Create(200, "{\"access_token\":\"tk-9\"}")
                : Tuple.Create(200, Extrato)))
            {
                var configuracao = new ConciliacaoBancariaConfiguracao
                {
                    Ambiente = ConciliacaoBancaria.Enumerados.Ambiente.Producao,
                    Banco = ConciliacaoBancaria.Enumerados.Banco.Sicoob,
                    UrlAPIAutenticacaoExtratoBancario = servidor.Url,
                    UrlAPIExtratoBancario = servidor.Url,
                    ClientId = "cli-1",
                    NumeroContaCorrente = "12345",
                    DataInicial = new DateTime(2024, 1, 20),
                    DataFinal = new DateTime(2024, 2, 10)
                };

                var extrato = new ConciliacaoBancaria.ConciliacaoBancaria(configuracao).BuscarExtrato();

                Assert.Contains("client_id=cli-1", servidor.Requisicoes[0].Corpo);
                // January is requested from day 20 to day 31, and February ends at day 10. Month
                // and year go in the path, and the days go in the query string.
                var janeiro = servidor.Requisicoes[1];
                Assert.StartsWith("/conta-corrente/v4/extrato/1/2024?", janeiro.Caminho);
                Assert.Contains("diaInicial=20", janeiro.Caminho);
                Assert.Contains("diaFinal=31", janeiro.Caminho);
                Assert.Equal("Bearer tk-9", janeiro.Cabecalhos["Authorization"]);
                Assert.StartsWith("/conta-corrente/v4/extrato/2/2024?", servidor.Requisicoes[2].Caminho);
                Assert.Contains("diaFinal=10", servidor.Requisicoes[2].Caminho);
                Assert.Equal(4, extrato.Count);
                // The debit's 12.50 comes back as -12.5, while the credit keeps its value of 100.
                Assert.Equal(-12.5m, ConversorHelper.Decimal(extrato.First(x => x.Tipo == "DEBITO").Valor));
                Assert.Equal(100m, ConversorHelper.Decimal(extrato.First(x => x.Tipo == "CREDITO").Valor));
            }
        }
    }
}
