/*
 * Builds a one-note recording request from a stored invoice, writes it to a file in the batch
 * folder, sends it and records the outcome on that same invoice. Transmitir_NFSe fixes the order:
 * GeraNota, then Salvar, then the Transmissao call, then ProcessaRetorno. Only a success state set
 * by ProcessaRetorno leads on to a query by RPS. GeraNota and Salvar are static and read no
 * instance state; the invoice object is what the steps share.
 */
using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.Xml.Serialization;
using Evvavex.Util;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.GEFISCO_1_0.Serializacao;
using Jalritor.NFS_e.UtilNfse;

namespace Jalritor.NFS_e.GEFISCO_1_0
{
    /// <summary>
    /// Records the invoice at the GEFISCO service (LeRPSeGravaNota): the RPS becomes one Nota with
    /// its taker and items, written to the batch folder and sent through Transmissao. The service
    /// answers at once with the recorded note; the answer is kept on the invoice (RetornoXML),
    /// its message (sRetorno) in SituacaoInfo, and a recorded note is then read by RPS.
    /// </summary>
    internal class TransmitirNFSe : Transmitir
    {
        /// <summary>
        /// Holds no state of its own; the _servicoNfse used for sending comes from the base class.
        /// </summary>
        internal TransmitirNFSe(SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {
        }

        internal override void Transmitir_NFSe(CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            LeRPSeGravaNota envio = GeraNota(nfse, "N");

            // The name repeats note number and company code, e.g. note 15 of company 3 gives
            // nfse_lote_15_3.xml, so sending the same pair again overwrites that file.
            string arquivo = path_Arquivos.NFSe_Lote + "\\" + string.Format("nfse_lote_{0}_{1}.xml", nfse.NumeroNota, nfse.CodEmpresas);
            // The document returned here, not the envio object, is what gets sent, so the clean-up
            // done in Salvar reaches the service.
            XmlDocument doc = Salvar(envio, arquivo);

            string retorno = new Transmissao(_servicoNfse, certificado).GravarNota(doc);
            ProcessaRetorno(retorno, nfse);

            if (nfse.Situacao == TipoSituacaoNFSe.Processado_Com_Sucesso)
                new ConsultaNFSe().Consultar(nfse, certificado, TipoServicoNFSe.Servico_consultar_nfse_rps);
        }

        /// <summary>
        /// Serializes, then reloads the file to strip the two schema namespace declarations
        /// XmlSerializer puts on the root, and saves again so the file matches the returned
        /// document.
        /// </summary>
        internal static XmlDocument Salvar(LeRPSeGravaNota envio, string arquivo)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(LeRPSeGravaNota));
            // FileMode.Create truncates an earlier file of the same name, and the using block
            // closes it before Load reopens it.
            using (Stream stream = new FileStream(arquivo, FileMode.Create))
                serializer.Serialize(stream, envio);

            XmlDocument doc = new XmlDocument();
            doc.PreserveWhitespace = false;
            doc.Load(arquivo);
            doc.InnerXml = doc.InnerXml.Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty);
            doc.InnerXml = doc.InnerXml.Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);
            // ChildNodes[0] is the XML declaration the serializer writes, so [1] is the root
            // element, whose child nodes get the substitution.
            TextoHelper.SubstituiCaracteresHTML(doc.ChildNodes[1].ChildNodes);
            doc.Save(arquivo);
            return doc;
        }

        /// <summary>
        /// A note comes back recorded when it carries its number (iNota); otherwise the service's
        /// message (sRetorno) is the inconformity.
        /// </summary>
        private void ProcessaRetorno(string xmlRetorno, CAD_NFSe nfse)
        {
            XmlDocument doc = new XmlDocument();
            // The answer is parsed from a cleaned copy, while RetornoXML below keeps the raw text.
            doc.LoadXml(AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetorno));

            nfse.RetornoXML = xmlRetorno;
            // Takes the first sRetorno anywhere in the answer; without one SituacaoInfo becomes
            // empty.
            nfse.SituacaoInfo = doc.GetElementsByTagName("sRetorno").Count > 0 ? doc.GetElementsByTagName("sRetorno")[0].InnerText : string.Empty;

            // Success needs a non-blank iNota: "123" succeeds, while an empty or whitespace-only
            // iNota, or none at all, is an inconformity.
            if (doc.GetElementsByTagName("iNota").Count > 0 && !string.IsNullOrWhiteSpace(doc.GetElementsByTagName("iNota")[0].InnerText))
                nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
            else
                nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
        }

        /// <summary>
        /// The note as the service records it; sSituacao is "N" for a note to record and "C" for
        /// one to cancel.
        /// </summary>
        internal static LeRPSeGravaNota GeraNota(CAD_NFSe nfse, string situacao)
        {
            LeRPSeGravaNotaTNotaNota nota = new LeRPSeGravaNotaTNotaNota();
            nota.sContribuinte = nfse.Emi_Inscricao_Municipal;
            nota.iRecibo = nfse.NumeroRPS;
            nota.dDataRecibo = nfse.DataEmissao.ToString("yyyy-MM-dd");
            nota.iNota = nfse.NumeroNFSe;
            nota.sSerie = nfse.SerieRPS;
            nota.dDataEmissao = nfse.DataEmissao.ToString("yyyy-MM-dd");
            nota.sCodigoVerificador = nfse.Codigo_Verificacao;
            nota.sSituacao = situacao;
            nota.sTributacao = nfse.Emi_NaturezaOperacao;
            // Math.Round without a mode rounds halves to even, so 0.125 becomes 0.12 and 0.135
            // becomes 0.14.
            nota.nValorTotal = Math.Round(nfse.Valor_Total_Servicos, 2);
            nota.nValorIss = Math.Round(nfse.ISSQN, 2);
            nota.nValorBaseCalculo = Math.Round(nfse.Base_Calculo, 2);

            LeRPSeGravaNotaTNotaNotaTTomador tomador = nota.tTomador = new LeRPSeGravaNotaTNotaNotaTTomador();
            tomador.sCPFTomador = nfse.Cli_CPF_CNPJ;
            // More than eleven characters means J, so a 14-digit number gives J, while 11 or
            // fewer, empty or null give F.
            tomador.sTipoTomador = !string.IsNullOrEmpty(nfse.Cli_CPF_CNPJ) && nfse.Cli_CPF_CNPJ.Length > 11 ? "J" : "F";
            tomador.sNomeTomador = nfse.Cli_RazaoSocial;
            // Street "Rua A" with number "100" becomes "Rua A, 100"; without a number the street
            // stands alone.
            tomador.sEnderecoTomador = string.IsNullOrEmpty(nfse.Cli_Numero) ? nfse.Cli_Logradouro : nfse.Cli_Logradouro + ", " + nfse.Cli_Numero;
            tomador.sCidadeTomador = nfse.Cli_Municipio;
            tomador.sUfTomador = nfse.Cli_Estado;
            // Several addresses joined by ';' keep only the first; null or empty passes through
            // unchanged.
            tomador.sEmailTomador = string.IsNullOrEmpty(nfse.Cli_email) ? nfse.Cli_email : nfse.Cli_email.Split(';')[0];

            nota.nIrAliquota = nfse.AliquotaIRRF;
            nota.nIrValor = Math.Round(nfse.IRRF, 2);
            nota.nPisPasep = Math.Round(nfse.PIS, 2);
            nota.nCofins = Math.Round(nfse.Cofins, 2);
            nota.nInss = Math.Round(nfse.INSS, 2);
            nota.nCsll = Math.Round(nfse.CSLL, 2);

            // A null item list counts as empty, giving iLinhas 0 and an empty item array.
            var itens = nfse.ItensNota ?? new System.Collections.Generic.List<CAD_NFSeItem>();
            nota.iLinhas = itens.Count;
            nota.tItens = new LeRPSeGravaNotaTNotaNotaTItens();
            // Sequence numbers start at 1; every item repeats the note's service code, CNAE and
            // ISS rate, and nValorServico takes the unit value while nValorTotal takes the item's
            // service value.
            nota.tItens.Itens = itens.Select((item, i) => new LeRPSeGravaNotaTNotaNotaTItensItens
            {
                iSequencia = i + 1,
                iServico = nfse.Cod_Servico,
                sCNAE = nfse.Emi_CNAE,
                sDescricao = item.DescricaoItem,
                nValorServico = Math.Round(item.ValorUnitario, 2),
                nAliquota = nfse.AliquotaISS,
                nValorIss = Math.Round(item.ValorIssqn, 2),
                nValorTotal = Math.Round(item.ValorServico, 2)
            }).ToArray();

            nota.sObservacao1 = nfse.MensagemAdicional;

            return new LeRPSeGravaNota { tNota = new LeRPSeGravaNotaTNota { Nota = new[] { nota } } };
        }
    }
}
