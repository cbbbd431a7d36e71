/*
 * Queries the municipal service for an issued NFSe by its number and copies the result onto the
 * shared Nfse entity. Lot status and lot queries both route to the single-note query. That query
 * builds the request, saves it to RetornoXML and to disk, sends it via Transmissao, then processes
 * the response. Processing first resets the status to Processado_Com_Erro with empty info. It then
 * either fills success data from the returned note or lists the error messages. When the reply has
 * neither, the note stays Processado_Com_Erro with empty SituacaoInfo, and RetornoXML still holds
 * the sent request.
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
    class ConsultasNFSe : ConsultasV2
    {
        internal ConsultasNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, X509Certificate2 certificado, Path_Arquivos path_Arquivos) 
            : base(servicoNfse, nfse, certificado, path_Arquivos) { }

        /// <summary>
        /// Both lot-oriented queries are answered by the single-note query, so callers get the same
        /// request and status handling through either entry point.
        /// </summary>
        internal override void Consultar_SituacaoLote() => Consultar_NFSePorRPS();

        internal override void Consultar_LoteRPS() => Consultar_NFSePorRPS();

        internal override void Consultar_NFSePorRPS()
        {
            var consultaNFSeRpsEnvio = MontaDadosConsultaNFSeRpsEnvio();
            SalvaClasseEnvioPrefeitura(consultaNFSeRpsEnvio);
            var consultarNfseServicoPrestadoResponse = TransmitirConsultaNFSe(consultaNFSeRpsEnvio);
            ProcessarRetornoConsultaNFSePrefeitura(consultarNfseServicoPrestadoResponse);
        }

        private tcConsultarNfseServicoPrestadoEnvio MontaDadosConsultaNFSeRpsEnvio()
        {
            tcConsultarNfseServicoPrestadoEnvio descricaoConsultaNFSeRpsEnvio = new tcConsultarNfseServicoPrestadoEnvio();
            descricaoConsultaNFSeRpsEnvio.ccm = ConversorHelper.Int(Nfse.Emi_Inscricao_Municipal);
            descricaoConsultaNFSeRpsEnvio.cnpj = Nfse.Emi_CPF_CNPJ;
            descricaoConsultaNFSeRpsEnvio.cpf = ServicoNfse.Username;
            descricaoConsultaNFSeRpsEnvio.senha = ServicoNfse.Password;
            // Despite the RPS naming, the request identifies the note by numero_nfse, converted
            // from the stored NumeroNFSe string.
            descricaoConsultaNFSeRpsEnvio.numero_nfse = ConversorHelper.Int(Nfse.NumeroNFSe);
            return descricaoConsultaNFSeRpsEnvio;
        }

        private ConsultarNfseServicoPrestadoResponse TransmitirConsultaNFSe(tcConsultarNfseServicoPrestadoEnvio consultarNfseRpsEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return transmissao.ConsultarNfseServicoPrestado(consultarNfseRpsEnvio);
        }

        private void ProcessarRetornoConsultaNFSePrefeitura(ConsultarNfseServicoPrestadoResponse consultarNfseServicoPrestadoResponse)
        {
            // The status is reset first, so success is set only when the reply actually carries
            // note data.
            Nfse.SituacaoInfo = "";
            Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
            // The path RetornoNota.EspelhoNfse.Nfse is followed, and any missing link gives null.
            // The presence of DadosNfse decides the success branch.
            tcNfse tcReturnNfse = consultarNfseServicoPrestadoResponse != null && consultarNfseServicoPrestadoResponse.RetornoNota != null
                                    ? consultarNfseServicoPrestadoResponse.RetornoNota.EspelhoNfse?.Nfse
                                    : null;
            var infoNfse = tcReturnNfse?.DadosNfse;
            tcEstruturaDescricaoErros[] erros = consultarNfseServicoPrestadoResponse != null ? consultarNfseServicoPrestadoResponse.Mensagens : null;
            if (infoNfse != null)
            {
                if (!string.IsNullOrWhiteSpace(infoNfse.TomadorCpfCnpj))
                {
                    string strCNPJSoap = infoNfse.TomadorCpfCnpj;
                    // A returned taker document that differs from Cli_CPF_CNPJ means the number
                    // belongs to another customer's note, so the code throws naming the RPS number
                    // and series. The comparison is exact string equality, so any difference in
                    // formatting also counts as a mismatch.
                    if (!string.IsNullOrWhiteSpace(strCNPJSoap) && !strCNPJSoap.Equals(Nfse.Cli_CPF_CNPJ))
                    {
                        throw new NFSeCustomException($"Número de RPS: {Nfse.NumeroNota}, Série: {Nfse.SerieRPS} já utilizado. Verifique a configuração de numeração da nota!");
                    }

                    // The NFSe number is replaced only when the returned number is positive, and
                    // only when a taker document was present.
                    if (tcReturnNfse.IdentificacaoNfse.Numero > 0)
                        Nfse.NumeroNFSe = tcReturnNfse.IdentificacaoNfse.Numero.ToString();
                }
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                Nfse.SituacaoInfo = "4 - Processado com Sucesso;";
                // The full response replaces the sent request in RetornoXML. This is the content
                // written to the distribution file, whose name uses NumeroNFSe as possibly just
                // updated.
                var doc = XmlHelper.Serialize(consultarNfseServicoPrestadoResponse);
                Nfse.RetornoXML = doc.OuterXml;
                if (!string.IsNullOrWhiteSpace(tcReturnNfse.IdentificacaoNfse.CodigoVerificacao))
                {
                    Nfse.Codigo_Verificacao = tcReturnNfse.IdentificacaoNfse.CodigoVerificacao;
                }
                if (!string.IsNullOrWhiteSpace(infoNfse.Observacoes))
                {
                    string strMensagemRetorno = infoNfse.Observacoes;
                    // Observations are appended to MensagemAdicional only when not already
                    // contained, so repeated queries don't duplicate them. OutrasInformacoes is
                    // always replaced.
                    if (!Nfse.MensagemAdicional.Contains(strMensagemRetorno)) Nfse.MensagemAdicional += " " + strMensagemRetorno;
                    Nfse.OutrasInformacoes = strMensagemRetorno;
                }
                // LinkNfse is assigned unconditionally, so a reply without a link clears any
                // previous value.
                Nfse.LinkNfse = tcReturnNfse.IdentificacaoNfse.LinkImpressao;
                var strArquivoDistribuicao = Path.Combine(PathArquivos.NFSe_Distribuicao, string.Format("NFSe_{0}_{1}.xml", Nfse.NumeroNFSe, Nfse.CodEmpresas));
                XMLHelper.SalvarXml(Nfse.RetornoXML, strArquivoDistribuicao, false);
                // Returned amounts overwrite the stored ones only when positive, so an Aliquota of
                // 0 keeps the previous Ret_Aliquota. ValorIss is checked through its Specified
                // flag instead, so an explicitly sent zero ISS is copied.
                if (infoNfse.Aliquota > 0)
                {
                    Nfse.Ret_Aliquota = ConversorHelper.Decimal(infoNfse.Aliquota);
                }
                if (infoNfse.ValorIssSpecified)
                {
                    Nfse.Ret_ValorIss = ConversorHelper.Decimal(infoNfse.ValorIss);
                }
                if (infoNfse.BaseCalculo > 0)
                {
                    Nfse.Ret_BaseCalculo = ConversorHelper.Decimal(infoNfse.BaseCalculo);
                }
                if (infoNfse.ValorLiquidoNfse > 0)
                {
                    Nfse.Ret_ValorTotalLiquido = ConversorHelper.Decimal(infoNfse.ValorLiquidoNfse);
                }
            }
            else if (erros != null && erros.Any())
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                // Each message becomes "id | process description Correção: error description", one
                // per line.
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, erros.Select(s => s.id + " | " + s.DescricaoProcesso + 
                                                                            " Correção: " + s.DescricaoErro));
            }
        }

        /// <summary>
        /// The generic parameter lets any query request be serialized. The fixed name pattern means
        /// a later query for the same note and company overwrites the earlier file.
        /// </summary>
        private void SalvaClasseEnvioPrefeitura<T>(T consultaEnvio)
        {
            var doc = XmlHelper.Serialize(consultaEnvio);
            doc.ChildNodes[1].ChildNodes.SubstituiCaracteresHTML();
            Nfse.RetornoXML = doc.OuterXml;
            var strArquivoConsulta = Path.Combine(PathArquivos.NFSe_Consulta, string.Format("consulta_nfse_por_rps_{0}_{1}.xml", Nfse.NumeroNota, Nfse.CodEmpresas));
            if (!string.IsNullOrWhiteSpace(strArquivoConsulta))
            {
                XMLHelper.SalvaClasseDiscoSerializadaXml(strArquivoConsulta, consultaEnvio);
            }
        }
    }
}
