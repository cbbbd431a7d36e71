/*
 * Builds a GerarNfse request from the Nfse record, serializes it to XML, signs it, saves it and
 * sends it, then reads the municipal response. Transmitir_NFSe drives the flow.
 * MontaDadosNFSeEnvio fills the request, and the XmlDocument is then cleaned, signed and saved in
 * that order before transmission. The _gerarNfseEnvio field carries the request between steps and
 * is replaced by the signed copy once signing succeeds. The result is reported through
 * Nfse.Situacao and Nfse.SituacaoInfo, or by throwing NFSeCustomException when the response holds
 * neither a note nor messages.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using System.Text.RegularExpressions;

using Jalritor.NFS_e.Entidade;
using Jalritor.NFS_e.NFSe_Services_IMA_2_03;
using Jalritor.NFS_e.UtilNfse;
using Evvavex.Util;
using Evvavex.Serialization.Xml;



using Convert = System.Convert;

namespace Jalritor.NFS_e.IMA_2_03
{
    sealed class TransmitirNFSe : TransmitirV2
    {
        /// <summary>
        /// Request shared by the steps. It is set from the built data, then replaced by the
        /// re-deserialized signed XML, and is what gets saved to disk and transmitted.
        /// </summary>
        private GerarNfseGerarNfseEnvio _gerarNfseEnvio;

        public TransmitirNFSe(SIS_ServicoNFSe servicoNfse, CAD_NFSe nfse, System.Security.Cryptography.X509Certificates.X509Certificate2 certificado, Path_Arquivos pathArquivos) : base(servicoNfse, nfse, certificado, pathArquivos) { }

        public override void Transmitir_NFSe()
        {
            _gerarNfseEnvio = MontaDadosNFSeEnvio();

            XmlDocument xmlRemessa = XmlHelper.Serialize(_gerarNfseEnvio);

            // Only non-empty serialized XML goes on to signing and sending; otherwise the note is
            // marked Inconformidade and nothing is transmitted.
            if (!string.IsNullOrWhiteSpace(xmlRemessa.OuterXml))
            {
                TextoHelper.SubstituiCaracteresHTML(xmlRemessa.ChildNodes[1].ChildNodes);
                // Namespace cleanup runs before signing so that the signature covers the final
                // text; editing the XML after signing would change the signed content.
                RemoveSchemasPadrao(xmlRemessa);
                AssinarClasseComXml(xmlRemessa);
                SalvarXMLEnvioPrefeitura(xmlRemessa);

                // By this point the field holds the signed object if re-deserialization in
                // AssinarClasseComXml succeeded.
                GerarNfseResponseGerarNfseResposta retorno = TransmitirNfse(_gerarNfseEnvio);

                ProcessarRetornoNfsePrefeitura(retorno);
            }
            else
            {
                Nfse.SituacaoInfo = "Ocorre um erro ao processar a NFSe.";
                Nfse.Situacao = TipoSituacaoNFSe.Inconformidade;
            }
        }

        /// <summary>
        /// Transimite a nota
        /// </summary>
        private GerarNfseResponseGerarNfseResposta TransmitirNfse(GerarNfseGerarNfseEnvio nfseEnvio)
        {
            var transmissao = new Transmissao(ServicoNfse, Certificado);
            return transmissao.GerarNfse(nfseEnvio);
        }

        /// <summary>
        /// Processa o Retorno da prefeituras da NFSe
        /// </summary>
        private void ProcessarRetornoNfsePrefeitura(GerarNfseResponseGerarNfseResposta gerarNfseResposta)
        {
            // Starts from an error status with empty info, so any path that does not overwrite
            // them leaves the note as Processado_Com_Erro.
            Nfse.SituacaoInfo = "";
            Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;

            // Each null-conditional step yields null when any level is missing, including a null
            // response.
            tcInfNfse infNfse = gerarNfseResposta?.ListaNfse?.CompNfse?.Nfse?.InfNfse;
            tcMensagemRetorno[] mensagemRetorno = gerarNfseResposta?.ListaMensagemRetorno?.MensagemRetorno;

            if (infNfse != null)
            {
                // A returned note is not read here; Nfse is passed to ConsultaNFSe with the RPS
                // query service type.
                var consultaNfse = new ConsultaNFSe();
                consultaNfse.Consultar(Nfse, Certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                return;
            }
            else if (mensagemRetorno != null && mensagemRetorno.Any())
            {
                Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Erro;
                // Each message becomes "Codigo | Mensagem Correção: Correcao", one per line. For
                // example, code "E4" with message "X" and correction "Y" gives "E4 | X Correção:
                // Y".
                Nfse.SituacaoInfo = string.Join(Environment.NewLine, mensagemRetorno.Select(s => s?.Codigo + " | " + s?.Mensagem + " Correção: " + s?.Correcao));

                // If any message carries code 8003 or E10, the error text is discarded, the note
                // is set to success and the same RPS query runs.
                if (mensagemRetorno.Any(x => x?.Codigo == "8003" || x?.Codigo == "E10"))
                {
                    Nfse.SituacaoInfo = "4 – Processado com Sucesso;";
                    Nfse.Situacao = TipoSituacaoNFSe.Processado_Com_Sucesso;
                    var consultaNfse = new ConsultaNFSe();
                    consultaNfse.Consultar(Nfse, Certificado, UtilNfse.TipoServicoNFSe.Servico_consultar_nfse_rps);
                    return;
                }
            }
            else
            {
                // Reached when there is no note and the message list is null or empty.
                throw new NFSeCustomException("O serviço municipal requisitado não retornou a NFSe solicitada.");
            }
        }

        private GerarNfseGerarNfseEnvio MontaDadosNFSeEnvio()
        {
            var tcLoteRps = new GerarNfseGerarNfseEnvio();

            // Must run first, because it creates the InfDeclaracaoPrestacaoServico that the next
            // three calls fill in.
            var infDps = Gerar_Lista_tcRps(tcLoteRps);

            Gerar_Servico(infDps);
            Gerar_Prestador(infDps);
            Gerar_Tomador(infDps);

            return tcLoteRps;
        }

        private tcInfDeclaracaoPrestacaoServico Gerar_Lista_tcRps(GerarNfseGerarNfseEnvio tcLoteRps)
        {
            // NaturezaOperacao is required; Gerar_Servico later parses it into ExigibilidadeISS.
            if (string.IsNullOrEmpty(Nfse.Emi_NaturezaOperacao)) throw new NFSeCustomException("Código da Natureza de Operação não informada.");

            //infDeclaracaoPrestacaoServico
            var rps = tcLoteRps.Rps = new tcDeclaracaoPrestacaoServico();
            var infDps = rps.InfDeclaracaoPrestacaoServico = new tcInfDeclaracaoPrestacaoServico();
            // This Id is the attribute the signer uses to locate the signed element.
            infDps.Id = "R" + Nfse.NumeroRPS;

            infDps.Rps = new tcInfRps
            {
                Status = 1,
                DataEmissao = DateTime.Now,
                IdentificacaoRps = new tcIdentificacaoRps()
                {
                    Numero = Nfse.NumeroRPS,
                    Serie = Nfse.SerieRPS,
                    Tipo = Convert.ToSByte(int.TryParse(Nfse.TipoRPS.ToString(), out int _result) ? _result : 1)
                },
            };

            infDps.IncentivoFiscal = 2;
            infDps.Competencia = DateTime.Now;

            // Falls back to 2 when the Simples Nacional flag is not numeric.
            infDps.OptanteSimplesNacional = Convert.ToSByte(int.TryParse(Nfse.Emi_OptanteSimplesNacional, out int _result2) ? _result2 : 2);
            infDps.RegimeEspecialTributacao = Convert.ToSByte(Nfse.Emi_RegimeEspecialTributacao);
            // The Specified flag makes XmlSerializer omit the element, so a regime of 0 is left
            // out of the XML.
            infDps.RegimeEspecialTributacaoSpecified = ConversorHelper.Int(Nfse.Emi_RegimeEspecialTributacao) > 0;


            return infDps;
        }

        private void Gerar_Servico(tcInfDeclaracaoPrestacaoServico infDps)
        {
            // The service list code must contain a dot, such as "1.05"; otherwise a plain
            // Exception is thrown.
            if (String.IsNullOrWhiteSpace(Nfse.Cod_Servico) || !Nfse.Cod_Servico.Contains(".")) throw new Exception("Lista de serviço inválida!");

            //Servico
            var servico = infDps.Servico = new tcDadosServico();

            //Valores
            var valores = servico.Valores = new tcValoresDeclaracaoServico();

            //ValorServicos
            valores.ValorServicos = ConversorHelper.Round(Nfse.Valor_Total_Servicos, 2);

            //ValorDeducoes
            valores.ValorDeducoes = Nfse.Outras_Deducoes;
            // Each retention and deduction below follows the same rule: it is emitted only when
            // greater than zero, so zero and negative values are omitted.
            valores.ValorDeducoesSpecified = valores.ValorDeducoes > 0;

            //ValorPis
            valores.ValorPis = Nfse.PIS;
            valores.ValorPisSpecified = valores.ValorPis > 0;

            //ValorCofins
            valores.ValorCofins = Nfse.Cofins;
            valores.ValorCofinsSpecified = valores.ValorCofins > 0;

            //ValorInss
            valores.ValorInss = Nfse.INSS;
            valores.ValorInssSpecified = valores.ValorInss > 0;

            //ValorIr
            valores.ValorIr = Nfse.IRRF;
            valores.ValorIrSpecified = Nfse.IRRF > 0;

            //ValorCsll
            valores.ValorCsll = Nfse.CSLL;
            valores.ValorCsllSpecified = valores.ValorCsll > 0;

            //OutrasRetencoes
            valores.OutrasRetencoes = Nfse.Outras_Retencoes;
            valores.OutrasRetencoesSpecified = valores.OutrasRetencoes > 0;

            //IssRetido
            servico.IssRetido = Convert.ToSByte(Nfse.ISSQN_Retido > 0 ? 0x01 : 0x02);

            //Aliquota


            valores.Aliquota = ConversorHelper.Round(Nfse.AliquotaISS, 4);
            valores.AliquotaSpecified = false;

            // Overrides the line above. The rate is sent only when incidence is "D" in any case
            // and the provider is a Simples Nacional optant (1). IncidenciaISSQN must not be null
            // here.
            valores.AliquotaSpecified = Nfse.IncidenciaISSQN.ToUpper() == "D" && infDps.OptanteSimplesNacional == 1;


            //ValorIss
            valores.ValorIss = ConversorHelper.Round(Nfse.ISSQN, 2);
            valores.ValorIssSpecified = servico.IssRetido.Equals(2);

            //DescontoCondicionado
            valores.DescontoCondicionado = 0.00M;
            // The conditional discount is always sent, as 0.00.
            valores.DescontoCondicionadoSpecified = true;
            //DescontoIncondicionado
            valores.DescontoIncondicionado = Nfse.Desconto_Incondicional;
            valores.DescontoIncondicionadoSpecified = Nfse.Desconto_Incondicional > 0;


            //ItemListaServico
            servico.ItemListaServico = Nfse.Cod_Servico;

            // CNAE is set only when it parses to a positive integer, so an empty or non-numeric
            // value leaves it unset.
            int _codigoCnae = int.TryParse(Nfse.Emi_CNAE, out int _result3) ? _result3 : 0;

            if (_codigoCnae > 0) servico.CodigoCnae = _codigoCnae;
            if (!String.IsNullOrEmpty(Nfse.Cod_TributacaoMunicipio)) servico.CodigoTributacaoMunicipio = Nfse.Cod_TributacaoMunicipio;

            //CodigoMunicipio
            servico.CodigoMunicipio = Nfse.Emi_Cod_MunicipioIBGE;
            //MunicipioIncidencia
            servico.MunicipioIncidencia = Nfse.IncidenciaISSQN.Equals("D", StringComparison.OrdinalIgnoreCase) ? Nfse.Emi_Cod_MunicipioIBGE : Nfse.CodCidadeIBGEIncidenciaISSQN;

            //Discriminacao
            servico.Discriminacao = UtilNfse.MontarDescricaoProdutosHelper.MontaDescricao(Nfse);
            // With incidence "D", the municipality is the issuer's IBGE code; otherwise it is the
            // incidence city code. It is emitted only when positive.
            servico.MunicipioIncidenciaSpecified = servico.MunicipioIncidencia > 0;

            // ExigibilidadeISS is taken from NaturezaOperacao, with 1 as the fallback when it is
            // not numeric.
            servico.ExigibilidadeISS = Convert.ToSByte(int.TryParse(Nfse.Emi_NaturezaOperacao, out int _result4) ? _result4 : 1);


        }

        private void Gerar_Prestador(tcInfDeclaracaoPrestacaoServico infDps)
        {
            // Documents of up to 11 characters go in Cpf and longer ones in Cnpj, so an 11-digit
            // value is a CPF and a 14-digit value a CNPJ.
            infDps.Prestador = new tcIdentificacaoPrestador
            {
                CpfCnpj = Nfse.Emi_CPF_CNPJ.Length <= 11 ? new tcCpfCnpj() { Cpf = Nfse.Emi_CPF_CNPJ } : new tcCpfCnpj() { Cnpj = Nfse.Emi_CPF_CNPJ },
                InscricaoMunicipal = Nfse.Emi_Inscricao_Municipal
            };
        }

        private void Gerar_Tomador(tcInfDeclaracaoPrestacaoServico infDps)
        {
            infDps.Tomador = new tcDadosTomador();
            var tomador = infDps.Tomador.IdentificacaoTomador = new tcIdentificacaoTomador();

            // The same CPF/CNPJ length rule applies to the taker, but only when a document is
            // present; inscription is set only when not blank.
            if (!String.IsNullOrEmpty(Nfse.Cli_CPF_CNPJ)) tomador.CpfCnpj = Nfse.Cli_CPF_CNPJ.Length <= 11 ? new tcCpfCnpj() { Cpf = Nfse.Cli_CPF_CNPJ } : new tcCpfCnpj() { Cnpj = Nfse.Cli_CPF_CNPJ };
            if (!String.IsNullOrWhiteSpace(Nfse.Cli_Inscricao_Municipal)) tomador.InscricaoMunicipal = Nfse.Cli_Inscricao_Municipal;

            infDps.Tomador.RazaoSocial = Nfse.Cli_RazaoSocial;

            var endereco = new tcEndereco();
            //Endereco
            endereco.Endereco = Nfse.Cli_Logradouro;
            // A missing street number is sent as "S/N".
            endereco.Numero = !String.IsNullOrEmpty(Nfse.Cli_Numero) ? Nfse.Cli_Numero : "S/N";
            //Bairro
            endereco.Bairro = Nfse.Cli_Bairro;

            if (!String.IsNullOrEmpty(Nfse.Cli_Complemento)) endereco.Complemento = Nfse.Cli_Complemento;

            //Uf
            endereco.Uf = Nfse.Cli_Estado;
            //Cep
            endereco.Cep = Nfse.Cli_CEP;

            endereco.CodigoMunicipio = Nfse.Cli_Estado.Equals("EX", StringComparison.OrdinalIgnoreCase) ? 99999 : Nfse.Cli_Cod_Municipio; // Estrangeiro "EX"
            // The municipality code is always emitted, even when it is zero.
            endereco.CodigoMunicipioSpecified = true;

            infDps.Tomador.Endereco = endereco;

            var contato = new tcContato();

            if (!String.IsNullOrEmpty(Nfse.Cli_Telefone))
                contato.Telefone = Regex.Replace(Nfse.Cli_Telefone, @"[()\-_]", String.Empty);
            // Only the first address of a semicolon-separated list is sent.
            if (!String.IsNullOrEmpty(Nfse.Cli_email)) contato.Email = Nfse.Cli_email.Split(';')[0];

            infDps.Tomador.Contato = contato;
        }
        
        /// <summary>
        /// Works by text replacement on InnerXml, which reparses the document in place. The caller
        /// relies on that in-place change rather than on the return value.
        /// </summary>
        private XmlDocument RemoveSchemasPadrao(XmlDocument xml)
        {
            //remove xml version pois o elemento não é a raiz do documento xml
            //remove declaração default do serializador
            xml.InnerXml = xml.InnerXml.
                Replace("<?xml version=\"1.0\"?>", string.Empty).
                Replace("<?xml version=\"1.0\" encoding=\"utf-8\"?>", string.Empty).
                Replace("xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"", string.Empty).
                Replace("xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"", string.Empty);

            return xml;
        }

        private void AssinarClasseComXml(XmlDocument xml)
        {
            var assinaturaNfse = new AssinarNFSe(Certificado, TipoServicoNFSe.Servico_enviar_lote_rps);

            // Signs the InfDeclaracaoPrestacaoServico element, referenced through its Id
            // attribute.
            assinaturaNfse.Assinar(xml, new List<string>() { "InfDeclaracaoPrestacaoServico" }, "Id");

            // If the signed XML does not deserialize back into the type, the field keeps the
            // unsigned object, and that object is what is then saved and sent.
            if (XMLHelper.TryDeserializeXml<GerarNfseGerarNfseEnvio>(xml.OuterXml, out GerarNfseGerarNfseEnvio gerarNfseEnvio))
            {
                _gerarNfseEnvio = gerarNfseEnvio;
            }
        }

        private void SalvarXMLEnvioPrefeitura(XmlDocument xml)
        {
            // RetornoXML receives the signed XML text. The file, named from the note number and
            // company code, is written by re-serializing the field rather than from this text.
            Nfse.RetornoXML = xml.OuterXml;
            string nomeArquivo = Path.Combine(PathArquivos.NFSe_Lote, $"nfse_lote_{Nfse.NumeroNota}_{Nfse.CodEmpresas}.xml");
            XMLHelper.SalvaClasseDiscoSerializadaXml<GerarNfseGerarNfseEnvio>(nomeArquivo, _gerarNfseEnvio);
        }

    }


}
