/*
 * Sends R-1000 and R-4020 events through InfoContribuinte and PagamentoBeneficiarioPessoaJuridica
 * with a throwaway certificate. ServicoFiscalLocal takes the requests, keeps them in Pedidos and
 * answers each one with Receita's fixed lot reply. The constructor sets the pt-BR culture, a temp
 * application folder and HttpContext.Current, and Dispose undoes all three. xUnit makes a new
 * instance for each test, so each test gets its own folder. The checks read the lot bodies back:
 * the event under its id, the signature over that id, the decimal format and the address posted
 * to.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Security.Cryptography.Xml;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using System.Web.Hosting;
using System.Xml;
using Jalritor.EFDReinf.Entidade;
using Jalritor.MDF_e.Tests;
using Xunit;

namespace Jalritor.EFDReinf.Tests
{
    public class EnvioEventosTests : IDisposable
    {
        private const string Lote = "http://www.reinf.esocial.gov.br/schemas/retornoLoteEventosAssincrono/v1_00_00";
        /// <summary>
        /// The culture the runner had is kept so Dispose can put it back.
        /// </summary>
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;
        /// <summary>
        /// Each instance gets its own root, and Dispose deletes the whole root.
        /// </summary>
        private readonly string _raiz = Path.Combine(Path.GetTempPath(), "reinf_" + Guid.NewGuid().ToString("N"));

        public EnvioEventosTests()
        {
            // The pt-BR culture writes decimals with a comma, and the vlrIR check below relies on
            // that.
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
            var site = Path.Combine(_raiz, "site");
            Directory.CreateDirectory(site);
            // HttpRuntime reads the application path from this domain data, so the code under test
            // writes under the temp site folder.
            AppDomain.CurrentDomain.SetData(".appPath", site + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
            HttpContext.Current = null;
            // A folder still in use is left behind instead of failing the test.
            try { Directory.Delete(_raiz, true); } catch (IOException) { }
        }

        /// <summary>
        /// The EFD-Reinf asynchronous lot reception, answering that the period is not open. (The
        /// protocol query goes through HttpClient, which under Mono takes no proxy from the
        /// process's settings, so the test's service can't stand in for it.)
        /// </summary>
        private static string Receita(ServicoFiscalLocal.Pedido pedido)
        {
            // The reply ignores the request, so both sends get the same result: response code 7
            // with one occurrence, code MS1010, which the sender turns into Motivo.
            return "<Reinf xmlns=\"" + Lote + "\"><retornoLoteEventosAssincrono><status><cdResposta>7</cdResposta><descResposta>Lote com erros</descResposta><ocorrencias><ocorrencia><tipo>1</tipo>" +
                   "<localizacao>/Reinf/envioLoteEventos</localizacao><codigo>MS1010</codigo><descricao>Periodo de apuracao nao aberto</descricao></ocorrencia></ocorrencias></status></retornoLoteEventosAssincrono></Reinf>";
        }

        /// <summary>
        /// Each call returns a new entity, so the two sends share no state.
        /// </summary>
        private static Reinf Cabecalho(string id)
        {
            // As 014's Reinf rules fill the send: layout 2, the CNPJ root as the inscription and
            // the ID made of inscription, date, time and sequence.
            return new Reinf
            {
                VersaoLeiaute = "2",
                Evento_tipoAmbiente = 2,
                Evento_processoEmissao = 1,
                Evento_versaoProcesso = "110",
                Contribuinte_tipoInscricao = 1,
                Contribuinte_nrInscricao = "61099008",
                DataInicial = new DateTime(2024, 3, 1),
                Evento_periodoApuracao = "2024-03",
                IdLote = id
            };
        }

        /// <summary>The lot holds the event under its id, signed over that id with the certificate.</summary>
        private static void AssinadoNoLote(string lote, string evento, string id, X509Certificate2 certificado)
        {
            var doc = new XmlDocument { PreserveWhitespace = true };
            doc.LoadXml(lote);
            // The first element with the event's tag name is taken as the event. Its parent holds
            // the event together with its Signature, and its grandparent is the lot's entry, which
            // carries the same value as Id.
            var elemento = (XmlElement)doc.GetElementsByTagName(evento)[0];
            Assert.Equal(id, elemento.GetAttribute("id"));
            Assert.Equal(id, ((XmlElement)elemento.ParentNode.ParentNode).GetAttribute("Id"));
            // The signed part is copied into a document of its own with whitespace kept, so the
            // digest is computed over the same content that was signed.
            var assinado = new XmlDocument { PreserveWhitespace = true };
            assinado.LoadXml(elemento.ParentNode.OuterXml);
            var signed = new SignedXml(assinado);
            signed.LoadXml((XmlElement)assinado.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]);
            // The reference points at the event through its id, so the signature covers that
            // element.
            Assert.Equal("#" + id, ((Reference)signed.SignedInfo.References[0]).Uri);
            // Only the signature is checked, not the chain of the self-signed certificate.
            Assert.True(signed.CheckSignature(certificado, true));
        }

        /// <summary>
        /// R-1000 and R-4020, filled as 014 fills them, are signed over their ids and sent in lots
        /// to the asynchronous service, whose answer comes back in Motivo.
        /// </summary>
        [Fact]
        public void R1000ER4020AssinadosEEnviados()
        {
            var certificado = CertificadoTeste.Certificado();
            using (var receita = new ServicoFiscalLocal(Receita))
            {
                const string id1000 = "ID1610990080000002024030510000000001";
                var r1000 = Cabecalho(id1000);
                r1000.ListaContribuinte.Add(new CadastroContribuinte
                {
                    ID = id1000,
                    iniValid = "2024-01",
                    fimValid = "",
                    classificacaoTributaria = "99",
                    indicativoEscrituracao = 1,
                    indicativoDesoneracao = 0,
                    indicativoAcordoIsencaoMulta = 0,
                    indicativoSituacaoPJ = 0,
                    Contato_nomeContato = "CONTADOR TESTE",
                    Contato_cpfContato = "12345678909",
                    Contato_foneFixo = "5499990000",
                    Contato_foneCelular = "5499990000",
                    Contato_email = "contador@empresa.example",
                    Software_cnpjSoftwareHouse = "11222333000181",
                    Software_nomeRazao = "EMPRESA EXEMPLO S.A.",
                    Software_nomeContato = "Direcao",
                    Software_telefone = "1155550100",
                    Software_email = "contato@exemplo.example"
                });
                // EnviarEvento signs the event, sends the lot and writes the reply's outcome into
                // the entity's Motivo.
                new InfoContribuinte().EnviarEvento(r1000, certificado);

                // The reply's occurrence code and text are joined as Erro:code-text.
                Assert.Equal("Erro:MS1010-Periodo de apuracao nao aberto", r1000.Motivo);
                // The first request taken is the R-1000 lot.
                AssinadoNoLote(receita.Pedidos[0].Corpo, "evtInfoContri", id1000, certificado);

                const string id4020 = "ID1610990080000002024030510000000002";
                var r4020 = Cabecalho(id4020);
                // The paying establishment is given by type 1 and the full CNPJ, while the header
                // carries only the CNPJ root.
                r4020.BeneficiarioPJ_tipoInscricaoEstabelecimento = "1";
                r4020.BeneficiarioPJ_nrInscricaoEstabelecimento = "61099008000141";
                var beneficiario = new BeneficiarioPessoaJuridica { ID = id4020, CNPJBeneficiario = "11222333000181", NomeBeneficiario = "PRESTADOR TESTE LTDA" };
                beneficiario.PagamentosBeneficiarioPessoaJuridica.Add(new BeneficiarioPessoaJuridicaPagamentos
                {
                    NaturezaRendimento = "17001",
                    Observacoes = "",
                    PagamentosFatoGerador = new List<BeneficiarioPessoaJuridicaPagamentosFatoGerador>
                    {
                        new BeneficiarioPessoaJuridicaPagamentosFatoGerador
                        {
                            // There is one payment with one taxable event: a gross value of 1000
                            // and IR of 15 on a base of 1000.
                            DataFatoGerador = new DateTime(2024, 3, 5),
                            ValorBruto = 1000m,
                            FatosGeradoresRetencoes = new BeneficiarioPessoaJuridicaPagamentosFatoGeradorRetencoes { ValorBaseIR = 1000m, ValorIR = 15m }
                        }
                    }
                });
                r4020.ListaPagamentoBeneficiarioPessoaJuridicas.Add(beneficiario);
                new PagamentoBeneficiarioPessoaJuridica().EnviarEvento(r4020, certificado);

                Assert.Equal("Erro:MS1010-Periodo de apuracao nao aberto", r4020.Motivo);
                // There is one request for each event sent.
                Assert.Equal(2, receita.Pedidos.Count);
                // The IR of 15 is written with two decimals and the pt-BR comma.
                Assert.Contains("<vlrIR>15,00</vlrIR>", receita.Pedidos[1].Corpo);
                AssinadoNoLote(receita.Pedidos[1].Corpo, "evtRetPJ", id4020, certificado);
                // Both lots go to the same reception host and path.
                Assert.All(receita.Pedidos, p => Assert.Equal("pre-reinf.receita.economia.gov.br/recepcao/lotes", p.Host + p.Caminho));
            }
        }
    }
}
