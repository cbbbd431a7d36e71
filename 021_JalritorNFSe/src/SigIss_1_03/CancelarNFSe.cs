/*
 * Cancels an issued NFSe with the municipal service. Cancelar_NFSe runs four steps in a fixed
 * order: build the cancellation request from the note and the service credentials, save it into
 * Nfse.RetornoXML and to a file, send it through Transmissao, then read the reply. Reading the
 * reply updates the shared Nfse entity inherited from CancelarV2. A returned note number, or an
 * A0103 message, marks the note Cancelado, and any other messages go to SituacaoInfo. A reply with
 * neither a note nor messages raises NFSeCustomException.
 */
using System;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.SigIss_1_03.Serializacao.Servico_nfse;
using Jalritor.NFS_e.UtilNfse;
using System.IO;
using Evvavex.Serialization.Xml;
using Evvavex.Util;

namespace Jalritor.NFS_e.SigIss_1_03
{
    sealed class CancelarNFSe : CancelarV2
    {
        internal CancelarNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos)
            : base(servicoNfse, nfse, certificado, path_Arquivos) { }

        /// <summary>
        /// The request is saved before it is sent, so RetornoXML and the cancellation file hold
        /// what was sent even if transmission or reply processing throws.
        /// </summary>
        public override void Cancelar_NFSe()
        {
            tcDescricaoCancelaNota cancelaNotaEnvio = MontaDadosNFSeEnvio();
            SalvaClasseEnvioPrefeitura(cancelaNotaEnvio);
            CancelarNotaResponse cancelarNotaResponse = TransmitirCancelamento(cancelaNotaEnvio);
            ProcessarRetornoCancelamentoPrefeitura(cancelarNotaResponse);
        }

        private void ProcessarRetornoCancelamentoPrefeitura(CancelarNotaResponse cancelarNotaResponse)
        {
            // Both reads are null-conditional, so a null response reaches the final else and
            // throws.
            tcEstruturaDescricaoErros[] erros = cancelarNotaResponse?.Mensagens;
            tcRetornoNota retornoNota = cancelarNotaResponse?.RetornoNota;
            // Success needs NotaSpecified and a positive number. For example, Nota 123 with
            // NotaSpecified true sets the current time and Cancelado, while Nota 0 falls through
            // to the message check.
            if (retornoNota?.NotaSpecified == true && retornoNota.Nota > 0)
            {
                Nfse.DataCancelamento = DateTime.Now;
                Nfse.Situacao = TipoSituacaoNFSe.Cancelado;
            }
            else if (erros != null && erros.Any())
            {
                // Each message becomes "id | error description Correção: process description", one
                // per line. A null entry still adds a line made only of the separators.
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, erros.Select(s => s?.id + " | " + s?.DescricaoErro + 
                                                                            " Correção: " + s?.DescricaoProcesso));
                // A0103 is handled like a successful cancellation. The date is set only when the
                // note was not already Cancelado, so an earlier cancellation date is kept.
                if (erros.Any(x => x?.id?.Equals("A0103") == true))
                {
                    if (Nfse.Situacao != TipoSituacaoNFSe.Cancelado)
                    {
                        Nfse.Situacao = TipoSituacaoNFSe.Cancelado;
                        Nfse.DataCancelamento = DateTime.Now;
                    }
                }
            }
            else
            {
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        private tcDescricaoCancelaNota MontaDadosNFSeEnvio()
        {
            tcDescricaoCancelaNota descricaoCancelaNota = new tcDescricaoCancelaNota();
            // The municipal registration and the note number are sent as integers. The cpf field
            // carries the service username and senha its password.
            descricaoCancelaNota.ccm = ConversorHelper.Int(Nfse.Emi_Inscricao_Municipal);
            descricaoCancelaNota.cnpj = Nfse.Emi_CPF_CNPJ;
            descricaoCancelaNota.cpf = ServicoNfse.Username;
            descricaoCancelaNota.senha = ServicoNfse.Password;
            descricaoCancelaNota.nota = ConversorHelper.Int(Nfse.NumeroNFSe);
            // Only the first address of a semicolon-separated list is sent, so "a@x;b@y" sends
            // "a@x".
            descricaoCancelaNota.email = Nfse.Cli_email.Contains(";") ? Nfse.Cli_email.Split(';')[0] : Nfse.Cli_email;
            descricaoCancelaNota.cod_cancelamento = Nfse.CodigoCancelamento;
            return descricaoCancelaNota;
        }

        private CancelarNotaResponse TransmitirCancelamento(tcDescricaoCancelaNota descricaoCancelaNota)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return transmissao.CancelarNfse(descricaoCancelaNota);
        }

        private void SalvaClasseEnvioPrefeitura(tcDescricaoCancelaNota descricaoCancelaNota)
        {
            // The nodes under the document's second top-level node are passed to
            // SubstituiCaracteresHTML before the XML is stored in RetornoXML. The file below is
            // written by serializing the object again, not from this doc.
            var doc = XmlHelper.Serialize(descricaoCancelaNota);
            doc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
            Nfse.RetornoXML = doc.OuterXml;
            // The name depends only on NumeroNota and CodEmpresas, so repeating a cancellation for
            // the same note and company writes to the same path.
            var strArquivoCancelamento = Path.Combine(PathArquivos.NFSe_Cancelamento, string.Format("cancelamento_nfse_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            XMLHelper.SalvaClasseDiscoSerializadaXml(strArquivoCancelamento, descricaoCancelaNota);
        }
    }
}
