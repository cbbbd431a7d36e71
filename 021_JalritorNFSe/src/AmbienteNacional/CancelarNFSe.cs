/*
 * Builds, signs, sends and records a cancellation event for one NFS-e in the national environment.
 * Cancelar_NFSe maps the invoice into a pedRegEvento request with GerarInfPedReg and serializes it
 * to a file in the cancellation folder. It then reloads that file, signs infPedReg, validates the
 * result and posts it through Transmissao.EnviarEvento. ProcessaRetorno unpacks the gzip/Base64
 * answer and marks the invoice object as cancelled. GetText reads single values out of the
 * returned event.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml.Serialization;
using System.Xml;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.UtilNfse;


namespace Jalritor.NFS_e.AmbienteNacional
{
    internal class CancelarNFSe : Cancelar
    {

        internal CancelarNFSe(Jalritor.NFS_e.Entidade.SIS_ServicoNFSe servicoNfse) : base(servicoNfse)
        {

        }

        /// <summary>
        /// Cancela nota fiscal
        /// </summary>
        /// <param name="nfse"></param>
        /// <param name="certificado"></param>
        /// <param name="path_Arquivos"></param>
        internal override void Cancelar_NFSe(Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // The request is rebuilt on each call, so dhEvento takes the current time of this
            // attempt.
            Serializacao.NFSeNacional.cs.TCPedRegEvt pedido = GerarInfPedReg(nfse);

            string fileName = string.Format("{0}.xml", nfse.ChaveAcessoNFSe);
            // FileMode.Create below overwrites any earlier file for the same access key, so a
            // retry replaces the previous request on disk.
            string localFile = Path.Combine(path_Arquivos.NFSe_Cancelamento, fileName);

            // The root name and namespace are set here and not taken from the class, so the
            // element is written as pedRegEvento in the nfse namespace.
            XmlRootAttribute xmlRoot = new XmlRootAttribute()
            {
                ElementName = "pedRegEvento",                        // raiz: pedRegEvento
                Namespace = "http://www.sped.fazenda.gov.br/nfse",     // NFSe v1.01
                IsNullable = false
            };
            XmlSerializer serializer = new XmlSerializer(typeof(Serializacao.NFSeNacional.cs.TCPedRegEvt), xmlRoot);

            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            // Mapping the empty prefix to the nfse namespace makes it the default namespace, and
            // stops the serializer from adding its usual xsi and xsd declarations.
            ns.Add(string.Empty, "http://www.sped.fazenda.gov.br/nfse");

            XmlWriterSettings xmlSettings = new XmlWriterSettings //New object XmlWriterSettings
            {
                Encoding = new UTF8Encoding(false),
                Indent = false,
                OmitXmlDeclaration = false
            };

            // Grava o arquivo com Declaração XML
            using (FileStream fs = new FileStream(localFile, FileMode.Create, FileAccess.Write, FileShare.None))
            using (XmlWriter xmlWriter = XmlWriter.Create(fs, xmlSettings))
            {
                xmlWriter.WriteStartDocument();                               // emite a declaração
                serializer.Serialize(xmlWriter, pedido, ns);
            }

            // If the file is not there, nothing is signed or sent and the method returns without
            // an error.
            if (File.Exists(localFile))
            {
                // PreserveWhitespace keeps the loaded text as it was written, so the signed
                // content matches the serialized bytes.
                XmlDocument Envio_xmldoc = new XmlDocument { PreserveWhitespace = true };
                Envio_xmldoc.Load(localFile);
                var notas = new List<string> { "infPedReg" };
                AssinarNFSe assina = new AssinarNFSe(certificado, TipoServicoNFSe.Servico_cancelar_nfse, null);
                // The element named infPedReg is signed, and its Id attribute is used as the
                // reference; validation then runs on the signed document.
                assina.Assinar(Envio_xmldoc, notas, "Id");
                ValidarXml.ValidarXMLEnvio(Envio_xmldoc);

                Transmissao Transcritor = new Transmissao(_servicoNfse, certificado);
                var eventoResponse = Transcritor.EnviarEvento(Envio_xmldoc, nfse.ChaveAcessoNFSe);

                // Only the response is passed on; the invoice object is changed inside
                // ProcessaRetorno, not here.
                ProcessaRetorno(eventoResponse, nfse, certificado, path_Arquivos);
            }
        }

        public static void ProcessaRetorno(Jalritor.NFS_e.AmbienteNacional.Entidades.EventoResponse eventoResponse, Jalritor.NFS_e.Entidade.CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
        {
            // A null response or an empty payload throws before any change is made to nfse, so the
            // invoice keeps its previous status.
            if (eventoResponse == null)
                throw new NFSeCustomException("Resposta do servidor NFS-e está vazia.");
            if (string.IsNullOrWhiteSpace(eventoResponse.eventoXmlGZipB64))
                throw new NFSeCustomException("Não foi possível obter o XML do Cancelamento. Verifique os dados informados.");

            var xmlRetornoCodificado = Transmissao.DecompressGZipBase64ToXml(eventoResponse.eventoXmlGZipB64);
            var xmlRetornoCodificadoLimpo = AjustaRetorno.RemoveCaracteresEspeciaisXML(xmlRetornoCodificado);
            var xmlDoc = new XmlDocument { PreserveWhitespace = true };

            try { xmlDoc.LoadXml(xmlRetornoCodificadoLimpo); }
            catch (Exception ex)
            {
                // Only the parse message is kept; Base64 or gzip errors from the decompression
                // above are not wrapped and reach the caller as they are.
                throw new NFSeCustomException("Falha ao carregar XML de retorno do cancelamento: " + ex.Message);
            }

            // Raiz esperada: evento (v1.01)
            var evento = xmlDoc.DocumentElement;
            // The root name is compared by local name and without case, so a prefixed or
            // differently cased "evento" root is still accepted.
            if (evento == null || !string.Equals(evento.LocalName, "evento", StringComparison.OrdinalIgnoreCase))
                throw new NFSeCustomException("Retorno não é um documento 'evento' do Ambiente Nacional.");

            // ===== Conferência mínima =====
            var infPedRegNode = xmlDoc.SelectSingleNode("//*[local-name()='infPedReg']") as XmlElement;
            // The Id comes from whichever infPedReg element appears first anywhere in the returned
            // event.
            string idPedReg = infPedRegNode?.GetAttribute("Id");
            string nPedRegEvento = GetText(new[] { "nPedRegEvento" }, ref xmlDoc);
            string cMotivo = GetText(new[] { "cMotivo" }, ref xmlDoc);
            string xMotivo = GetText(new[] { "xMotivo" }, ref xmlDoc);
            string nSeqEvento = GetText(new[] { "nSeqEvento" }, ref xmlDoc);

            // Atualizações no objeto local:
            nfse.Situacao = Entidade.TipoSituacaoNFSe.Cancelado;

            // Mensagem de info com os dados do evento
            nfse.SituacaoInfo = $"Cancelamento registrado. nPedRegEvento={nPedRegEvento ?? "001"}, cMotivo={cMotivo ?? "-"}, xMotivo={xMotivo ?? "-"}.";
            // The protocol number is replaced only when an Id was found, so an older value stays
            // if the event has none.
            if (!string.IsNullOrWhiteSpace(idPedReg)) nfse.NumeroProtocolo = idPedReg;
        }

        /// <summary>
        /// Mapeamento conforme Schemas\_4_00\leiauteNFe_v4_00.xsd  
        /// </summary>
        /// <param name="nfse"></param>
        private static Serializacao.NFSeNacional.cs.TCPedRegEvt GerarInfPedReg(Entidade.CAD_NFSe nfse)
        {
            Serializacao.NFSeNacional.cs.TCPedRegEvt pedido = new Serializacao.NFSeNacional.cs.TCPedRegEvt();
            // Campos Obrigatórios
            pedido = new Serializacao.NFSeNacional.cs.TCPedRegEvt();
            // The first assignment of versao in this request is this one, fixed at "1.00".
            pedido.versao = "1.00";

            Serializacao.NFSeNacional.cs.TCInfPedReg infPedReg = new Serializacao.NFSeNacional.cs.TCInfPedReg();
            // tipopAmbiente 1 gives Item1; 0, 2 or any other value falls to Item2.
            if (nfse.tipopAmbiente == 1)
                infPedReg.tpAmb = Serializacao.NFSeNacional.cs.TSTipoAmbiente.Item1;
            else
                infPedReg.tpAmb = Serializacao.NFSeNacional.cs.TSTipoAmbiente.Item2;
            infPedReg.verAplic = Helper.GetVersaoAplicacao();
            // The "K" specifier on the local DateTime.Now adds the machine's UTC offset, for
            // example "-03:00", after the seconds.
            infPedReg.dhEvento = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ssK");

            // An 11-character document becomes CPFAutor; 14 characters, any other length, empty or
            // null become CNPJAutor, with Item set to the same value.
            if (!string.IsNullOrEmpty(nfse.Emi_CPF_CNPJ) && nfse.Emi_CPF_CNPJ.Length == 11)
                infPedReg.ItemElementName = Serializacao.NFSeNacional.cs.ItemChoiceType.CPFAutor;
            else
                infPedReg.ItemElementName = Serializacao.NFSeNacional.cs.ItemChoiceType.CNPJAutor;
            infPedReg.Item = nfse.Emi_CPF_CNPJ;

            infPedReg.chNFSe = nfse.ChaveAcessoNFSe;
            infPedReg.nPedRegEvento = "001"; // Primeira tentativa de envio.

            // The suffix repeats 101101, the number in the TE101101 type used below, followed by
            // 001, the value given to nPedRegEvento, so changing either of those means changing
            // this Id too.
            infPedReg.Id = "PRE" + nfse.ChaveAcessoNFSe + "101101001";

            Serializacao.NFSeNacional.cs.TE101101 infCancelamento = new Serializacao.NFSeNacional.cs.TE101101();
            infCancelamento.xDesc = Serializacao.NFSeNacional.cs.TE101101XDesc.CancelamentodeNFSe;
            // Code 1 maps to Item1 and 2 to Item2; 0, 3 or any other value is sent as Item9.
            switch (nfse.CodigoCancelamento)
            {
                case 1: // Cancelamento por erro na emissão
                    infCancelamento.cMotivo = Serializacao.NFSeNacional.cs.TSCodJustCanc.Item1; //        <cMotivo>1</cMotivo><!--1 = Erro de emissão-->
                    break;
                case 2: // Serviço não prestado
                    infCancelamento.cMotivo = Serializacao.NFSeNacional.cs.TSCodJustCanc.Item2; //        <cMotivo>2</cMotivo><!--2 = Serviço não prestado-->
                    break;
                default: // Outros
                    infCancelamento.cMotivo = Serializacao.NFSeNacional.cs.TSCodJustCanc.Item9; //        <cMotivo>9</cMotivo><!--9 = Outros-->
                    break;
            }
            infCancelamento.xMotivo = nfse.MotivoCancelamento; // xMotivo Descrição do motivo do cancelamento

            infPedReg.Item1 = infCancelamento;
            pedido.infPedReg = infPedReg;

            return pedido;
        }

        /// <summary>
        /// Searches the whole document by local name, ignoring namespaces. Names are tried in
        /// order, and the first node in document order with non-blank text wins, trimmed. If none
        /// matches, the result is null.
        /// </summary>
        private static string GetText(string[] names, ref XmlDocument xmlDoc)
        {
            foreach (var n in names)
            {
                var node = xmlDoc.SelectSingleNode("//*[local-name()='" + n + "']");
                if (node != null && !string.IsNullOrWhiteSpace(node.InnerText))
                    return node.InnerText.Trim();
            }
            return null;
        }
    }
}
