/*
 * Drives the bank returns routine end to end. A local listener answers the bank's token, paid-list
 * and boleto-detail calls. Preparar seeds a bank pointing at that listener, one open title per
 * nosso número and a routine for that bank, and Executar posts the routine's code to the host.
 * Tests then read the returns table and the titles to see what the run recorded or settled. The
 * listener takes its paid list from a function, so a test can change the answer between runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Integracoes.Tests;
using Xunit;

namespace Jalritor.ERP.Web.Tests
{
    /// <summary>
    /// Through the started host over HTTP, with a local listener standing in for Banco do Brasil's
    /// collection API: the automatic routine of bank returns records the boletos the bank paid and,
    /// when it settles, settles their titles through this system's api/Financeiro.
    /// </summary>
    [Collection(ServidorApi.Colecao)]
    public class RemessasRetornosApiTests
    {
        readonly HttpClient client;

        public RemessasRetornosApiTests(ServidorApi servidor) { client = servidor.Host.Client; }

        /// <summary>
        /// The bank's answers: its token, the boletos paid today (none when pagos is empty) and
        /// each one's detail (settled).
        /// </summary>
        static ServidorLocal Banco(Func<string[]> pagos)
        {
            // The handler answers by path: token, boleto detail, and any other path as the boleto
            // list.
            return new ServidorLocal((metodo, caminho) =>
            {
                // The token answer is a bearer token with expires_in of 600.
                if (caminho.StartsWith("/token")) return Tuple.Create(200, "{\"access_token\":\"t\",\"token_type\":\"Bearer\",\"expires_in\":600}");
                // Every boleto detail answers with state code 6 and the fixture customer's name,
                // whatever boleto is asked for.
                if (caminho.StartsWith("/boletos/")) return Tuple.Create(200, "{\"codigoEstadoTituloCobranca\":6,\"nomeSacadoCobranca\":\"Fazenda Boa Vista\"}");
                string dia = DateTime.Today.ToString("dd.MM.yyyy");
                // Only list queries with indicadorSituacao=B get the paid boletos. pagos is called
                // on each request, so its current answer is the one used.
                var boletos = caminho.Contains("indicadorSituacao=B") ? pagos() : new string[0];
                // Each paid boleto is listed with today's movement and credit dates in dd.MM.yyyy,
                // and with Valor of its number as both its current and its paid value.
                return Tuple.Create(200, "{\"boletos\":[" + string.Join(",", boletos.Select(n => "{\"numeroBoletoBB\":\"" + n + "\",\"dataVencimento\":\"01.12.2026\",\"dataMovimento\":\"" + dia +
                    "\",\"dataCredito\":\"" + dia + "\",\"valorAtual\":" + Valor(n) + ",\"valorPago\":" + Valor(n) + ",\"estadoTituloCobranca\":\"Liquidado\"}")) + "]}");
            });
        }

        /// <summary>
        /// The value is 100 plus the number's last two digits: 00031285570000000201 gives 101.
        /// </summary>
        static int Valor(string nossoNumero) => 100 + int.Parse(nossoNumero.Substring(18));

        /// <summary>
        /// The bank at the listener, an open title of it for each nosso número (its value from the
        /// number), and a return routine of that bank; the routine's callbacks go to this host.
        /// </summary>
        int Preparar(ServidorLocal banco, bool baixar, out List<int> titulos, params string[] nossosNumeros)
        {
            using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
            {
                // The configuration change is saved together with the rows below.
                db.Set<TAB_ConfiguradorGeral>().Single().HabilitarGeracaoArquivosRemessaRetornoBancarioNovoFormato = true;
                // A TAB_RotinasAutomaticas row is added only when there is none. It points the
                // routines' callbacks at this host, with the routines' token.
                if (!db.TAB_RotinasAutomaticas.Any())
                    db.TAB_RotinasAutomaticas.Add(new TAB_RotinasAutomaticas { UrlComunicacao = client.BaseAddress.ToString(), CodTokenAPI = db.TAB_TokenAPI.Single(t => t.Token == BancoERP.TokenRotinas).Cod });
                // TrimEnd drops a trailing slash from the listener's Url before it becomes the
                // bank's base addresses.
                var bb = db.TAB_Bancos.Add(new TAB_Bancos { Descricao = "Banco do Brasil", NumeroBanco = 1, TipoComunicacao = TipoComunicacao.API, URLAPIOAuth = banco.Url.TrimEnd('/'), URLAPIBoletos = banco.Url.TrimEnd('/'),
                    TokenBasic = "Basic dTpw", DeveloperApplicationKey = "chave", BBConvenio = "3128557", Agencia = "1234", Conta = "56789" });
                db.SaveChanges();
                // The titles belong to the fixture's customer with CPF 11122233344.
                int cliente = db.TAB_Clientes.Single(c => c.CPF == "11122233344").Cod;
                // Numero is the last three digits, for example 201. Each title is issued one day
                // after the previous one, so i = 1 lands a day after i = 0.
                var lista = nossosNumeros.Select((n, i) => db.TAB_FinanceiroTitulos.Add(new TAB_FinanceiroTitulos { Tipo = "R", Numero = n.Substring(17), Sequencia = 1, CodEmpresas = BancoERP.CodEmpresa, CodClientes = cliente, CodBancos = bb.Cod,
                    NossoNumero = n, Valor = Valor(n), ValorPago = 0, DataEmissao = new DateTime(2026, 11, 1).AddDays(i), DataVencimento = new DateTime(2026, 12, 1), DataProgramacao = new DateTime(2026, 12, 1) })).ToList();
                var rotina = new TAB_RotinasAutomaticasIntegracaoRemessasRetornos { Descricao = "Retornos BB", TipoIntegracao = RotinasAutomaticasTipoIntegracao.Retorno, FinalidadeIntegracao = RotinasAutomaticasFinalidadeIntegracao.Cobranca,
                    FazerBaixaLiquidacaoTitulos = baixar, ExpressaoCrontab = "0 7 * * *", NaoEnviarAvisoFalha = true };
                // The routine covers only this bank.
                rotina.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Add(new TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos { CodBancos = bb.Cod });
                db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Add(rotina);
                // After this save the titles and the routine have their codes, which go back to
                // the test.
                db.SaveChanges();
                titulos = lista.Select(t => t.Cod).ToList();
                return rotina.Cod;
            }
        }

        /// <summary>Runs a routine of bank remittances and returns through its route, as its scheduled job calls it.</summary>
        internal static HttpResponseMessage Executar(HttpClient client, int rotina)
        {
            // The body is only the routine's code; the routines' token authorizes it.
            var pedido = new HttpRequestMessage(HttpMethod.Post, "api/RotinasAutomaticas/IntegracaoRemessasRetornos") { Content = new StringContent(rotina.ToString(), System.Text.Encoding.UTF8, "application/json") };
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", BancoERP.TokenRotinas);
            return client.SendAsync(pedido).Result;
        }

        [Fact]
        public void Return_PaidBoleto_IsRecordedInTheRoutinesContext()
        {
            const string nosso = "00031285570000000201";
            using (var banco = Banco(() => new[] { nosso }))
            {
                // With settling off, the run only records the paid boleto.
                int rotina = Preparar(banco, false, out _, nosso);

                Assert.Equal(HttpStatusCode.OK, Executar(client, rotina).StatusCode);
                // The return row stores the number without its three leading zeros, and its paid
                // value must be 101.
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                    Assert.Equal(Valor(nosso), db.TAB_FinanceiroTitulosCobrancasRetornos.Single(r => r.NossoNumero == "31285570000000201").ValorPago);
            }
        }

        [Fact]
        public void Return_TwoPaidBoletos_EachKeepsItsTitlesIssueDate()
        {
            string[] nossos = { "00031285570000000301", "00031285570000000302" };
            using (var banco = Banco(() => nossos))
            {
                // Two titles issued a day apart are both paid in the same run.
                int rotina = Preparar(banco, false, out _, nossos);

                Assert.Equal(HttpStatusCode.OK, Executar(client, rotina).StatusCode);
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // The prefix matches both stored numbers, 301 and 302, without their leading
                    // zeros. Ordering by number lines them up with the titles' issue dates.
                    var emissoes = db.TAB_FinanceiroTitulosCobrancasRetornos.Where(r => r.NossoNumero.StartsWith("3128557000000030")).OrderBy(r => r.NossoNumero).Select(r => r.DataEmissao).ToList();
                    Assert.Equal(new DateTime?[] { new DateTime(2026, 11, 1), new DateTime(2026, 11, 2) }, emissoes);
                }
            }
        }

        [Fact]
        public void Return_Settling_SettlesEachPaidTitleOnceAndNothingWithoutMovements()
        {
            string[] nossos = { "00031285570000000401", "00031285570000000402" };
            // pagos is a captured local, so reassigning it later changes what the listener lists
            // on the next run.
            var pagos = nossos;
            using (var banco = Banco(() => pagos))
            {
                int rotina = Preparar(banco, true, out var titulos, nossos);
                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // The return check asks this host for each title's value on its payment date
                    var geral = db.Set<TAB_ConfiguradorGeral>().Single();
                    geral.HabilitarConferenciaValoresBoletos = 1;
                    // EnderecoExternoSistema points that check at the test host.
                    geral.EnderecoExternoSistema = client.BaseAddress.ToString();
                    db.SaveChanges();
                }

                // The same paid boletos are listed on two runs in a row; the second run must not
                // settle them again.
                Assert.Equal(HttpStatusCode.OK, Executar(client, rotina).StatusCode);
                Assert.Equal(HttpStatusCode.OK, Executar(client, rotina).StatusCode);
                // Then the bank answers no movements
                pagos = new string[0];
                // Its status is not checked; the totals below show whether a run with no movements
                // changed anything.
                Executar(client, rotina);

                using (var db = new DataBaseEntities(BancoERP.ConexaoERP))
                {
                    // Each title's paid value must equal its boleto's value, 101 and 102, and not
                    // twice that, with today as the payment date.
                    var liquidados = db.TAB_FinanceiroTitulos.Where(t => titulos.Contains(t.Cod)).OrderBy(t => t.Cod).ToList();
                    Assert.Equal(new decimal?[] { 101m, 102m }, liquidados.Select(t => t.ValorPago));
                    Assert.All(liquidados, t => Assert.Equal(DateTime.Today, t.DataPagamento));
                    // Exactly one payment row per title, of the same amounts.
                    Assert.Equal(new decimal?[] { 101m, 102m }, db.TAB_FinanceiroTitulosPagamentos.Where(p => titulos.Contains(p.CodFinanceiroTitulos ?? 0)).OrderBy(p => p.CodFinanceiroTitulos).Select(p => p.Valor).ToList());
                }
            }
        }
    }
}
