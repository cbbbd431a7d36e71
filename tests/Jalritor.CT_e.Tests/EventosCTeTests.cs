/*
 * Sends CT-e events to ServicoFiscalLocal, which keeps each request's host and body and answers
 * with what its function returns for that request. One test sends a correction letter and then a
 * cancellation; the other sends the taker's disagreement. The constructor points the application
 * root at a site folder inside a temporary root, so the check that CTe/CartaCorrecao appears next
 * to site shows where the letter writes its files. Each test sets a current HttpContext, and
 * Dispose restores the culture, clears the context and removes the folder.
 */
using System;
using System.Globalization;
using System.IO;
using System.Web;
using System.Web.Hosting;
using Jalritor.CT_e.CancelamentoCTe_4_00;
using Jalritor.CT_e.CartaCorrecaoCTe_4_00;
using Jalritor.CT_e.Entidade;
using Jalritor.MDF_e.Tests;
using Xunit;

namespace Jalritor.CT_e.Tests
{
    /// <summary>Shares the process's way out (the web proxy) with the send test: they run one at a time.</summary>
    [Collection("Saida")]
    public class EventosCTeTests : IDisposable
    {
        /// <summary>
        /// One access key is shared by the events and the canned replies, so chCTe in each reply
        /// matches the event that was sent.
        /// </summary>
        private const string Chave = "43240361099008000141570010000015011050324015";
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;
        private readonly string _raiz = Path.Combine(Path.GetTempPath(), "cte_eventos_" + Guid.NewGuid().ToString("N"));

        public EventosCTeTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
            var site = Path.Combine(_raiz, "site");
            Directory.CreateDirectory(site);
            AppDomain.CurrentDomain.SetData(".appPath", site + Path.DirectorySeparatorChar);
            AppDomain.CurrentDomain.SetData(".appVPath", "/");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
            HttpContext.Current = null;
            try { Directory.Delete(_raiz, true); } catch (IOException) { }
        }

        /// <summary>
        /// Builds the event service's SOAP reply with status 135 for the given event type and
        /// protocol number, inside the namespaces of the 4.00 event result.
        /// </summary>
        private static string Retorno(string tpEvento, string nProt)
        {
            return ServicoFiscalLocal.Envelope("<cteRecepcaoEventoResult xmlns=\"http://www.portalfiscal.inf.br/cte/wsdl/CTeRecepcaoEventoV4\"><retEventoCTe versao=\"4.00\" xmlns=\"http://www.portalfiscal.inf.br/cte\"><infEvento><tpAmb>2</tpAmb><cOrgao>43</cOrgao><cStat>135</cStat>" +
                "<xMotivo>Evento registrado e vinculado a CT-e</xMotivo><chCTe>" + Chave + "</chCTe><tpEvento>" + tpEvento + "</tpEvento><nSeqEvento>1</nSeqEvento><dhRegEvento>2024-03-06T09:00:00-03:00</dhRegEvento><nProt>" + nProt + "</nProt></infEvento></retEventoCTe></cteRecepcaoEventoResult>");
        }

        /// <summary>
        /// A CT-e corrected and then cancelled inside a web request (the letter's files go beside
        /// the site): both events pass the schema checks the code makes, reach the state's event
        /// service with the Id of the 4.00 layout (ID, type, key, three-digit sequence) and take
        /// the service's protocol.
        /// </summary>
        [Fact]
        public void CTeCorrigidoECancelado()
        {
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
            var certificado = CertificadoTeste.Certificado();
            // One service answers both calls. A body with event type 110110 gets protocol
            // 143240000000010, and any other body gets the 110111 reply with 143240000000011, so
            // each result can be traced back to its call.
            using (var sefaz = new ServicoFiscalLocal(p => p.Corpo.Contains("<tpEvento>110110</tpEvento>") ? Retorno("110110", "143240000000010") : Retorno("110111", "143240000000011")))
            {
                var carta = new CteCorrectionLetter
                {
                    Ide_ChaveAcessoCTe = Chave,
                    Ide_CodUFEmitente = 43,
                    Ide_Ambiente = 2,
                    Ide_ModeloDocumento = "57",
                    Emit_CNPJ = "61099008000141",
                    NumeroSequenciaEvento = "1",
                    FusoHorario = "-03:00"
                };
                carta.ListaCCeInfCorrecao.Add(new CteCorrectionLetterInfo { GrupoAlterado = "compl", CampoAlterado = "xObs", ValorAlterado = "ENTREGA NO PORTAO 2" });
                new CartaCorrecaoCTe_4_00.CartaCorrecaoCTe_4_00().EnviarCartaCorrecao(carta, certificado);

                Assert.Equal("135 - Evento registrado e vinculado a CT-e", carta.Motivo);
                Assert.Equal("143240000000010", carta.Protocolo);
                // The Id is ID, then the event type, then the key, then sequence 1 padded to three
                // digits: ID110110 + key + 001.
                Assert.Equal("ID110110" + Chave + "001", carta.Id);

                var cte = new CTe
                {
                    Path_Salvar = "/dados",
                    Ide_ChaveAcessoCTe = Chave,
                    Ide_CodUFEmitente = 43,
                    Ide_Ambiente = 2,
                    Ide_ModeloDocumento = "57",
                    Emit_CNPJ = "61099008000141",
                    Protocolo = "143240000000001",
                    NumeroSequenciaEvento = "1",
                    FusoHorario = "-03:00",
                    XmlSalvarAquivo = false
                };
                new CancelamentoCTe_4_00.CancelamentoCTe_4_00().SolicitarCancelamento(cte, "FRETE EMITIDO EM DUPLICIDADE", certificado);

                Assert.Equal("135 - Evento registrado e vinculado a CT-e", cte.Motivo);
                Assert.Equal("143240000000011", cte.ProtocoloCancelameto);
                Assert.Contains("<nProt>143240000000011</nProt>", cte.XmlDistribuicao);
                // The requests are kept in order, with the letter first and then the cancellation,
                // which is why Pedidos[0] and Pedidos[1] are checked as they are.
                Assert.Equal(2, sefaz.Pedidos.Count);
                // State 43 in test environment 2 sends both events to the SVRS test host.
                Assert.All(sefaz.Pedidos, p => Assert.Equal("cte-homologacao.svrs.rs.gov.br", p.Host));
                Assert.Contains("Id=\"ID110111" + Chave + "001\"", sefaz.Pedidos[1].Corpo);
                Assert.Contains("<valorAlterado>ENTREGA NO PORTAO 2</valorAlterado>", sefaz.Pedidos[0].Corpo);
                // The letter's folder is created under _raiz, one level above the site folder that
                // was set as the application root.
                Assert.True(Directory.Exists(Path.Combine(_raiz, "CTe", "CartaCorrecao")));
            }
        }

        /// <summary>
        /// The taker's disagreement goes to the state's event service with the reason the caller
        /// gives as its observation, accented letters as written (the body is UTF-8).
        /// </summary>
        [Fact]
        public void DesacordoDoTomadorLevaOMotivoDado()
        {
            HttpContext.Current = new HttpContext(new SimpleWorkerRequest("default.aspx", "", new StringWriter()));
            var motivo = "MERCADORIA N\u00C3O RECEBIDA PELO TOMADOR";
            using (var sefaz = new ServicoFiscalLocal(p => Retorno("610110", "143240000000012")))
            {
                var desacordo = new CTeManifestarDesacordo
                {
                    Ide_ChaveAcessoCTe = Chave,
                    Ide_CodUFEmitente = 43,
                    Ide_Ambiente = 2,
                    Emit_CNPJ = "61099008000141"
                };
                new ManifestacaoTomador().ManifestarPrestacaoServicoDesacordo(desacordo, motivo, CertificadoTeste.Certificado());

                Assert.Equal("135 - Evento registrado e vinculado a CT-e", desacordo.Motivo);
                Assert.Equal("143240000000012", desacordo.Protocolo);
                // Exactly one request is sent, and its xObs holds the reason exactly as it was
                // given.
                Assert.Contains("<xObs>" + motivo + "</xObs>", Assert.Single(sefaz.Pedidos).Corpo);
            }
        }
    }
}
