using System;
using System.Globalization;
using System.Xml;
using Jalritor.NF_e.Entidade;
using Xunit;

namespace Jalritor.NF_e.Tests
{
    public class CancelamentoTests : IDisposable
    {
        private readonly CultureInfo _cultura = CultureInfo.CurrentCulture;

        public CancelamentoTests()
        {
            CultureInfo.CurrentCulture = new CultureInfo("pt-BR");
        }

        public void Dispose()
        {
            CultureInfo.CurrentCulture = _cultura;
        }

        /// <summary>
        /// The NFC-e cancellation as the PDV asks for it (MOD_NFCe31 CancelarNFe: a desktop
        /// program, no web request, nothing saved to disk) reaches the state's event service,
        /// signed and checked by the schema, and the service's protocol comes back on the note
        /// with the cancelled note's event file.
        /// </summary>
        [Fact]
        public void NFCeCanceladaComoOPDVPede()
        {
            const string chave = "43260361099008000141650010000012341000012345";
            using (var sefaz = new ServicoFiscalLocal(p => ServicoFiscalLocal.Envelope(
                "<nfeResultMsg xmlns=\"http://www.portalfiscal.inf.br/nfe/wsdl/NFeRecepcaoEvento4\"><retEnvEvento versao=\"1.00\" xmlns=\"http://www.portalfiscal.inf.br/nfe\"><idLote>0</idLote><tpAmb>2</tpAmb><cStat>128</cStat>" +
                "<retEvento versao=\"1.00\"><infEvento><tpAmb>2</tpAmb><cOrgao>43</cOrgao><cStat>135</cStat><xMotivo>Evento registrado e vinculado a NF-e</xMotivo><chNFe>" + chave +
                "</chNFe><tpEvento>110111</tpEvento><nSeqEvento>1</nSeqEvento><nProt>143260000000099</nProt></infEvento></retEvento></retEnvEvento></nfeResultMsg>")))
            {
                var nfce = new NFe
                {
                    Ide_ChaveAcessoNFe = chave,
                    Protocolo = "143260000000001",
                    Ide_Ambiente = 2,
                    Ide_ModeloDocumento = "65",
                    Emit_CNPJ = "61099008000141",
                    Ide_CodUFEmitente = 43,
                    FusoHorario = "-03:00",
                    CodEmpresas = 1,
                    Ide_TipoEmissao = (int)Tipo_Emissao_NFE.Normal,
                    FusoHorarioHorasVariacao = 0,
                    XmlSalvarAquivo = false
                };

                new CancelamentoNFE().SolicitarCancelamento(nfce, "VENDA DIGITADA EM DUPLICIDADE", NotaTeste.Certificado());

                Assert.Equal("135 - Evento registrado e vinculado a NF-e", nfce.Motivo);
                Assert.Equal(2, nfce.Situacao);
                Assert.Equal("143260000000099", nfce.ProtocoloCancelameto);
                var pedido = Assert.Single(sefaz.Pedidos);
                Assert.Equal("nfce-homologacao.sefazrs.rs.gov.br", pedido.Host);
                Assert.Contains("<chNFe>" + chave + "</chNFe>", pedido.Corpo);
                Assert.Contains("<xJust>VENDA DIGITADA EM DUPLICIDADE</xJust>", pedido.Corpo);
                var evento = new XmlDocument();
                evento.LoadXml(nfce.XmlDistribuicao);
                Assert.Equal("procEventoNFe", evento.DocumentElement.LocalName);
                Assert.Equal("ID110111" + chave + "01", ((XmlElement)evento.GetElementsByTagName("infEvento")[0]).GetAttribute("Id"));
                Assert.Equal(1, evento.GetElementsByTagName("Signature", "http://www.w3.org/2000/09/xmldsig#").Count);
                Assert.Equal("143260000000099", evento.GetElementsByTagName("nProt")[1].InnerText);
            }
        }
    }
}
