/*
 * Builds and sends boleto requests to the Itaú boleto API. Gerar maps an Entidades.Boleto onto the
 * API model through PopulaBeneficiario, PopulaDadosBoleto and PopulaAcoesPermitidas, serializes it
 * to JSON and posts it with the headers from MontarParameterHeader and the configured client
 * certificate. It then copies the bank's digitable line, barcode and nosso número back onto the
 * same object. Each stage of the exchange is appended to boleto.DadosRequisicaoAPI, so the caller
 * can inspect the trace even when the call fails. Cancelar sends a write-off for an existing
 * boleto, and Consultar always throws.
 */
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Itau.Model;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;
using Configuracao = Jalritor.Integracoes.Bancos.Entidades.Configuracao;
using ConsultarBoletoResponse = Jalritor.Integracoes.Bancos.Entidades.ConsultarBoletoResponse;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;
using Jalritor.Util.UI;
using Evvavex.Serialization.Json;
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Net;
using Negativacao = Jalritor.Integracoes.Bancos.Itau.Model.Negativacao;

namespace Jalritor.Integracoes.Bancos.Itau
{
    /// <summary>
    /// Holds only the configuration it was built with, and each request builds its own Comunicacao,
    /// so an instance keeps no state between calls.
    /// </summary>
    class Boleto
    {
        /// <summary>
        /// Supplies the environment, API URL, certificate, application key and bearer token used by
        /// every request.
        /// </summary>
        public Configuracao configuracao { get; private set; }

        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Returns the same object it received, now filled with the bank's identifiers. On any
        /// failure it rethrows with a readable message and leaves the trace in DadosRequisicaoAPI.
        /// </summary>
        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            try
            {
                // Cleared first so the trace holds only this attempt and the catch block can
                // append to it even if serialization fails.
                boleto.DadosRequisicaoAPI = string.Empty;
                Model.Boleto boletoAPI = new Model.Boleto();
                // A fresh GUID is sent as id_boleto on every call, so a repeated call registers a
                // new request rather than reusing the previous id.
                Guid id = Guid.NewGuid();
                boletoAPI.data.id_boleto = id.ToString();
                // In Homologacao the bank is asked only to validate the boleto, and any other
                // environment asks for it to be put into effect.
                if (this.configuracao.Ambiente == Ambiente.Homologacao)
                    boletoAPI.data.etapa_processo_boleto = "validacao";
                else
                    boletoAPI.data.etapa_processo_boleto = "efetivacao";
                boletoAPI.data.codigo_canal_operacao = "API";
                // The three Popula calls fill separate parts of boletoAPI.data, and all of them
                // must finish before the object is serialized.
                PopulaBeneficiario(boletoAPI, boleto);
                PopulaDadosBoleto(boletoAPI, boleto);
                PopulaAcoesPermitidas(boletoAPI, boleto);
                string request = JsonHelper.SerializeObject(boletoAPI);

                // The route is appended to URLAPIBoletos. The third argument is left empty here,
                // as in every other Comunicacao built in these classes.
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos", "");
                comunicacao.asParameterHeader(MontarParameterHeader());
                comunicacao.asCertificado(configuracao.Certificado);
                boleto.DadosRequisicaoAPI = "Request: " + request + Environment.NewLine;
                // Records the environment and base URL so a trace from homologation can be told
                // apart from one from production.
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Configuração: " + configuracao.Ambiente.ToString() + " " + configuracao.URLAPIBoletos + Environment.NewLine;
                // Efetua o post em requisição assincrona
                string response = comunicacao.PostJsonAsync(request);
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Response: " + response + Environment.NewLine;

                // The response is deserialized only after it has been logged, so a malformed body
                // still leaves its raw text in the trace before the catch runs.
                BoletoResponse boletoResponse = JsonHelper.DeserializeObject<BoletoResponse>(response);

                // When the bank returns several individual entries, the loop overwrites the fields
                // each time, so the last entry wins. With no entries, the boleto comes back
                // without a line, barcode or nosso número.
                if (boletoResponse.data.dado_boleto.dados_individuais_boleto.Count > 0)
                {
                    foreach (var item in boletoResponse.data.dado_boleto.dados_individuais_boleto)
                    {
                        boleto.LinhaDigitavel = item.numero_linha_digitavel;
                        boleto.CodigoBarras = item.codigo_barras;
                        boleto.NossoNumero = item.numero_nosso_numero;
                    }


                }

                return boleto;

            }
            catch (Exception e)
            {
                // ErrosHelper turns an Itaú JSON error body into lines of code, message and field
                // errors. When the text is not such JSON, it returns the raw text.
                string mensagemErro = ErrosHelper.AjustaMensagemErro(e.Message);
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Mensagem Erro: " + mensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI = boleto.DadosRequisicaoAPI + "Exception: " + e.Message;
                // The readable text becomes the message the caller sees, and the original
                // exception is kept as InnerException.
                throw new Exception(mensagemErro, e);
            }
        }

        /// <summary>
        /// Returns an empty string on success, because the response body of the PATCH is not
        /// examined.
        /// </summary>
        public string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                // IDBoletoAPI is placed in the path as given, so it must be the identifier the
                // bank uses for the boleto.
                Comunicacao comunicacao = new Comunicacao(configuracao.URLAPIBoletos, "/boletos/" + boletoCancelamento.IDBoletoAPI + "/baixa", "");
                comunicacao.asParameterHeader(MontarParameterHeader());
                comunicacao.asCertificado(configuracao.Certificado);
                // Efetua o post em requisição assincrona
                string response = comunicacao.PatchJsonAsync("{}");
                return string.Empty;

            }
            catch (Exception e)
            {
                // Unlike Gerar, the message does not go through ErrosHelper, so the caller sees
                // the text Comunicacao raised.
                throw new Exception(e.Message, e);
            }
        }
        /// <summary>
        /// Always throws, whatever the filters, and the message points the user to the CNAB file
        /// instead.
        /// </summary>
        public List<ConsultarBoletoResponse> Consultar(Dictionary<string, object> filtros)
        {
            throw new Exception("Atenção: O Banco Itaú não disponibiliza uma API para consulta de pagamentos de boletos em lote, dessa forma esse recurso não está disponível. Realize o procedimento via arquivo CNAB.");
        }
        /// <summary>
        /// Fills boletoAPI.data.beneficiario. Text fields go through
        /// BancoHelper.RemoveCaracteresInvalidos with the limits 50, 45, 15 and 20, while UF and
        /// CEP are copied unchanged.
        /// </summary>
        public void PopulaBeneficiario(Model.Boleto boletoAPI, Entidades.Boleto boleto)
        {

            Beneficiario beneficiario = new Beneficiario();
            // The current account number identifies the beneficiary to the API.
            beneficiario.id_beneficiario = boleto.NumeroContaCorrente;
            beneficiario.nome_cobranca = BancoHelper.RemoveCaracteresInvalidos(boleto.NomeBeneficiario, 50); ;
            TipoPessoa tipoPessoa = new TipoPessoa();
            // Only a legal-entity beneficiary gets a person code and CNPJ. Any other type leaves
            // the TipoPessoa object with no code set.
            if (boleto.TipoPessoaBeneficiario == TipoDePessoa.Juridica)
            {
                tipoPessoa.codigo_tipo_pessoa = "J";
                //Colocar CNPJ do beneficiario
                tipoPessoa.numero_cadastro_nacional_pessoa_juridica = boleto.CNPJBeneficiario;
            }
            beneficiario.tipo_pessoa = tipoPessoa;
            Endereco endereco = new Endereco();
            string enderecoBeneficiario = boleto.EnderecoBeneficiario;
            // The street number is appended after a comma only when it is not blank, before the
            // length limit is applied. For example, "Rua A" and "10" give "Rua A, 10".
            if (!string.IsNullOrWhiteSpace(boleto.NumeroBeneficiario))
                enderecoBeneficiario += ", " + boleto.NumeroBeneficiario;
            endereco.nome_logradouro = BancoHelper.RemoveCaracteresInvalidos(enderecoBeneficiario, 45);
            endereco.nome_bairro = BancoHelper.RemoveCaracteresInvalidos(boleto.BairroBeneficiario, 15);
            endereco.nome_cidade = BancoHelper.RemoveCaracteresInvalidos(boleto.CidadeBeneficiario, 20);
            endereco.sigla_UF = boleto.EstadoBeneficiario;
            endereco.numero_CEP = boleto.CepBeneficiario;
            beneficiario.endereco = endereco;
            boletoAPI.data.beneficiario = beneficiario;

        }

        /// <summary>
        /// Fills the whole dado_boleto block: fixed boleto kind, amounts, protest and negative
        /// listing, payer, interest, fine, discount, guarantor and the one individual entry.
        /// </summary>
        public void PopulaDadosBoleto(Model.Boleto boletoAPI, Entidades.Boleto boleto)
        {
            DadosBoleto dadosBoleto = new Model.DadosBoleto();
            // Money is sent as whole cents padded to 17 digits. For example, a Valor of 123.45
            // becomes 12345 and then "00000000000012345".
            string FORMAT_VALOR = "00000000000000000";
            // Percentages are multiplied by 100000 and padded to 12 digits. For example, 2.5
            // becomes 250000 and then "000000250000".
            string FORMAT_PERCENTUAL = "000000000000";

            // The kind, delivery form, due-date type 3 and species 01 are fixed, so every boleto
            // sent is an "a vista" Duplicata Mercantil meant for printing.
            dadosBoleto.descricao_instrumento_cobranca = "boleto";
            dadosBoleto.tipo_boleto = "a vista";
            dadosBoleto.forma_envio = "impressao";
            dadosBoleto.codigo_carteira = boleto.NumeroCarteira.ToString();
            dadosBoleto.codigo_tipo_vencimento = 3;
            // This is the same amount as valor_titulo in the individual entry below, since both
            // come from boleto.Valor.
            dadosBoleto.valor_total_titulo = (boleto.Valor * 100).ToString(FORMAT_VALOR);
            dadosBoleto.codigo_especie = "01";
            dadosBoleto.descricao_especie = "DM - Duplicata Mercantil";
            // Only the code "A" counts as accepted and is sent as "S". Any other value, null
            // included, is sent as "N".
            dadosBoleto.codigo_aceite = boleto.CodigoAceite == "A" ? "S" : "N";
            dadosBoleto.data_emissao = boleto.DataEmissao.ToString("yyyy-MM-dd");
            // A ValorAbatimento of zero is sent as seventeen zeros rather than left out.
            dadosBoleto.valor_abatimento = (boleto.ValorAbatimento * 100).ToString(FORMAT_VALOR);
            dadosBoleto.desconto_expresso = false;
            // NumeroFinanceiroTitulos also appears below, cut to 10 characters, as
            // texto_seu_numero.
            dadosBoleto.texto_uso_beneficiario = BancoHelper.RemoveCaracteresInvalidos(boleto.NumeroFinanceiroTitulos, 25);
            Protesto protesto = new Protesto();
            // Protest is attached only when CodigoProtesto is exactly 1. Otherwise
            // dadosBoleto.protesto is never assigned.
            if (boleto.CodigoProtesto == 1)
            {
                protesto.quantidade_dias_protesto = boleto.NumeroDiasProtesto;
                protesto.protesto = true;
                dadosBoleto.protesto = protesto;
            }
            Negativacao negativacao = new Negativacao();
            // Negative listing follows the same rule as protest and is attached only when
            // CodigoNegativacao equals 1.
            if (boleto.CodigoNegativacao == 1)
            {

                negativacao.negativacao = true;
                negativacao.quantidade_dias_negativacao = boleto.NumeroDiasNegativacao;
                dadosBoleto.negativacao = negativacao;
            }

            // Monta Pagador
            Pagador pagador = new Pagador();

            Pessoa pessoa = new Pessoa();
            // The name is set before the branch so it is filled for both kinds of payer.
            pessoa.nome_pessoa = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.Nome, 50);
            TipoPessoa tipoPessoa = new TipoPessoa();
            // A non-blank CNPJ makes the payer a legal entity, whatever the CPF holds. Otherwise
            // the payer is a natural person identified by CPF.
            if (!string.IsNullOrWhiteSpace(boleto.Cliente.CNPJ))
            {
                pessoa.nome_fantasia = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.NomeFantasia, 50);
                tipoPessoa.codigo_tipo_pessoa = "J"; // Para pessoa juridica o código é J
                tipoPessoa.numero_cadastro_nacional_pessoa_juridica = boleto.Cliente.CNPJ;
            }
            else
            {
                pessoa.nome_pessoa = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.Nome, 50);
                tipoPessoa.codigo_tipo_pessoa = "F"; // Para pessoa física o código é F
                tipoPessoa.numero_cadastro_pessoa_fisica = boleto.Cliente.CPF;
            }

            pessoa.tipo_pessoa = tipoPessoa;
            pagador.pessoa = pessoa;
            Endereco endereco = new Endereco();
            string enderecoPagador = boleto.Cliente.Endereco;
            // The number is added only when it is positive and the complement only when it is not
            // blank. For example, "Rua B", 25 and "Apto 3" give "Rua B, 25, Apto 3", and a zero
            // number is left out.
            if (boleto.Cliente.EnderecoNumero > 0)
                enderecoPagador += ", " + boleto.Cliente.EnderecoNumero.ToString();
            if (!string.IsNullOrWhiteSpace(boleto.Cliente.EnderecoComplemento))
                enderecoPagador += ", " + boleto.Cliente.EnderecoComplemento;
            endereco.nome_logradouro = BancoHelper.RemoveCaracteresInvalidos(enderecoPagador, 45);
            endereco.nome_bairro = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.Bairro, 15);
            endereco.nome_cidade = BancoHelper.RemoveCaracteresInvalidos(boleto.Cliente.Cidade, 20);
            endereco.sigla_UF = boleto.Cliente.UF;
            endereco.numero_CEP = boleto.Cliente.CEP;
            pagador.endereco = endereco;
            dadosBoleto.pagador = pagador;

            Juros juros = new Juros();

            // Code 93 sends a daily amount in cents, and code 90 sends a monthly rate scaled by
            // 100000. Any other type sends code 05 with no value, days or date.
            switch (boleto.TipoJurosMora)
            {
                case TipoDeJurosMora.ValorfixoPorDia:
                    juros.codigo_tipo_juros = "93"; // Valor por dia
                    juros.valor_juros = (boleto.ValorJurosMora * 100).ToString(FORMAT_VALOR);
                    juros.quantidade_dias_juros = 1; //Fixo em um dia por exigência do Itaú
                    juros.data_juros = boleto.DataJurosMora.ToString("yyyy-MM-dd");
                    break;
                case TipoDeJurosMora.TaxaMensal:
                    juros.codigo_tipo_juros = "90"; // Taxa Mensal
                    // For example, a monthly rate of 1 becomes 100000 and is sent as
                    // "000000100000".
                    juros.percentual_juros = (boleto.PorcentagemJurosMora * 100000).ToString(FORMAT_PERCENTUAL);
                    juros.quantidade_dias_juros = 1; //Fixo em um dia por exigência do Itaú
                    juros.data_juros = boleto.DataJurosMora.ToString("yyyy-MM-dd");
                    break;
                default:
                    juros.codigo_tipo_juros = "05"; // Sem Juros
                    break;
            }

            dadosBoleto.juros = juros;

            Multa multa = new Multa();
            // Code 01 sends a fixed amount in cents, and code 02 sends a percentage scaled by
            // 100000. Any other type sends 03 with no value or days.
            switch (boleto.TipoMulta)
            {
                case TipoDeMulta.ValorfixoPorDia:
                    multa.codigo_tipo_multa = "01";
                    multa.quantidade_dias_multa = 1;  //Fixo em um dia por exigência do Itaú
                    multa.valor_multa = (boleto.ValorMulta * 100).ToString(FORMAT_VALOR);
                    break;
                case TipoDeMulta.Percentual:
                    multa.codigo_tipo_multa = "02";
                    multa.quantidade_dias_multa = 1; //Fixo em um dia por exigência do Itaú
                    multa.percentual_multa = (boleto.PorcentagemMulta * 100000).ToString(FORMAT_PERCENTUAL);
                    break;
                default:
                    multa.codigo_tipo_multa = "03";
                    break;
            }
            dadosBoleto.multa = multa;

            // One Descontos entry is always added, even in the default code 00 case, where it
            // carries only zero days.
            Model.Desconto descontoAPI = new Model.Desconto();
            Descontos desconto = new Descontos();
            descontoAPI.descontos = new List<Descontos>();
            switch (boleto.TipoDesconto)
            {
                case TipoDeDesconto.Valorfixo:
                    descontoAPI.codigo_tipo_desconto = "01";
                    desconto.quantidade_dias_desconto = 0; // Quantidade de dias para o desconto é 0 dessa forma o itaú considera até a data de vencimento
                    desconto.valor_desconto = (boleto.ValorDesconto * 100).ToString(FORMAT_VALOR);
                    // For fixed-value and percentage discounts, the date is the due date, so the
                    // discount applies up to that day.
                    desconto.data_desconto = boleto.DataVencimento.ToString("yyyy-MM-dd"); ; // Fixo na data de vencimento para valores até a data de vencimento
                    break;
                case TipoDeDesconto.Percentual:
                    descontoAPI.codigo_tipo_desconto = "02";
                    desconto.quantidade_dias_desconto = 0; // Quantidade de dias para o desconto é 0 dessa forma o itaú considera até a data de vencimento
                    desconto.percentual_desconto = (boleto.PorcentagemDesconto * 100000).ToString(FORMAT_PERCENTUAL);
                    desconto.data_desconto = boleto.DataVencimento.ToString("yyyy-MM-dd"); ; // Fixo na data de vencimento para valores até a data de vencimento
                    break;
                // Both per-day anticipation types send code 91 with the amount in cents and no
                // date.
                case TipoDeDesconto.ValorPorDiaAntecipacao:
                    descontoAPI.codigo_tipo_desconto = "91";
                    desconto.quantidade_dias_desconto = 0;
                    desconto.valor_desconto = (boleto.ValorDesconto * 100).ToString(FORMAT_VALOR);
                    break;
                case TipoDeDesconto.ValorPorAntecipacaoDiaUtil:
                    descontoAPI.codigo_tipo_desconto = "91";
                    desconto.quantidade_dias_desconto = 0;
                    desconto.valor_desconto = (boleto.ValorDesconto * 100).ToString(FORMAT_VALOR);
                    break;
                case TipoDeDesconto.PercentualAntecipacaoDiaCorrido:
                    descontoAPI.codigo_tipo_desconto = "90";
                    desconto.quantidade_dias_desconto = 0; // Quantidade de dias para o desconto é 0 dessa forma o itaú considera até a data de vencimento
                    // The daily rate is multiplied by 30 before scaling. For example, 0.1 per day
                    // becomes 0.1 × 30 × 100000 = 300000, which is sent as "000000300000".
                    desconto.percentual_desconto = (boleto.PorcentagemDesconto * 30 * 100000).ToString(FORMAT_PERCENTUAL); // 30 FIXO OBRIGATORIO PELO ITAU APRESENTAR UM VALOR PERCENTUAL
                    break;
                default:
                    descontoAPI.codigo_tipo_desconto = "00";
                    desconto.quantidade_dias_desconto = 0;
                    break;
            }
            descontoAPI.descontos.Add(desconto);

            dadosBoleto.desconto = descontoAPI;

            RecebimentoDivergente recebimentoDivergente = new RecebimentoDivergente();
            recebimentoDivergente.codigo_tipo_autorizacao = "03"; // Só recebe o valor exato, ou inferior caso o valor tenha atingido o valor mínimo
            dadosBoleto.recebimento_divergente = recebimentoDivergente;

            // The guarantor block is sent only when NomeAvalista is not empty. Its name and trade
            // name are copied as they are, while its address fields go through
            // RemoveCaracteresInvalidos.
            if (!string.IsNullOrEmpty(boleto.NomeAvalista))
            {
                SacadorAvalista sacadorAvalista = new SacadorAvalista();
                Pessoa pessoaSacadorAvalista = new Pessoa();
                sacadorAvalista.exclusao_sacador_avalista = false;
                pessoaSacadorAvalista.nome_pessoa = boleto.NomeAvalista;
                TipoPessoa tipoPessoaSacadorAvalista = new TipoPessoa();
                // Any type other than Juridica is treated as a natural person, and CNPJCPFAvalista
                // fills the CNPJ or the CPF field to match.
                if (boleto.TipoPessoaAvalista == TipoDePessoa.Juridica)
                {
                    pessoaSacadorAvalista.nome_fantasia = boleto.NomeFantasiaAvalista;
                    tipoPessoaSacadorAvalista.codigo_tipo_pessoa = "J";
                    tipoPessoaSacadorAvalista.numero_cadastro_nacional_pessoa_juridica = boleto.CNPJCPFAvalista;
                }
                else
                {
                    tipoPessoaSacadorAvalista.codigo_tipo_pessoa = "F";
                    tipoPessoaSacadorAvalista.numero_cadastro_pessoa_fisica = boleto.CNPJCPFAvalista;
                }
                pessoaSacadorAvalista.tipo_pessoa = tipoPessoaSacadorAvalista;
                sacadorAvalista.pessoa = pessoaSacadorAvalista;
                Endereco enderecoSacadorAvalista = new Endereco();
                string enderecoSacadorAvalistaBoleto = boleto.EnderecoAvalista;
                if (!string.IsNullOrWhiteSpace(boleto.NumeroAvalista))
                    enderecoSacadorAvalistaBoleto += ", " + boleto.NumeroAvalista;
                enderecoSacadorAvalista.nome_logradouro = BancoHelper.RemoveCaracteresInvalidos(enderecoSacadorAvalistaBoleto, 45);
                enderecoSacadorAvalista.nome_bairro = BancoHelper.RemoveCaracteresInvalidos(boleto.BairroAvalista, 15);
                enderecoSacadorAvalista.nome_cidade = BancoHelper.RemoveCaracteresInvalidos(boleto.CidadeAvalista, 20);
                enderecoSacadorAvalista.sigla_UF = boleto.EstadoAvalista;
                enderecoSacadorAvalista.numero_CEP = boleto.CepAvalista;
                sacadorAvalista.endereco = enderecoSacadorAvalista;
                dadosBoleto.sacador_avalista = sacadorAvalista;
            }


            // The request always carries exactly one individual entry. It holds the nosso número,
            // the due date, the amount in cents and TextoHelper.Substring of
            // NumeroFinanceiroTitulos from 0 with length 10.
            List<DadosIndividuaisBoleto> dadosIndividuaisBoletos = new List<DadosIndividuaisBoleto>();
            DadosIndividuaisBoleto dadosIndividuaisBoleto = new DadosIndividuaisBoleto();
            dadosIndividuaisBoleto.numero_nosso_numero = boleto.NossoNumero;
            dadosIndividuaisBoleto.data_vencimento = boleto.DataVencimento.ToString("yyyy-MM-dd");
            dadosIndividuaisBoleto.valor_titulo = (boleto.Valor * 100).ToString(FORMAT_VALOR);
            dadosIndividuaisBoleto.texto_seu_numero = TextoHelper.Substring(boleto.NumeroFinanceiroTitulos, 0, 10);
            dadosIndividuaisBoletos.Add(dadosIndividuaisBoleto);

            dadosBoleto.dados_individuais_boleto = dadosIndividuaisBoletos;
            boletoAPI.data.dado_boleto = dadosBoleto;
        }

        /// <summary>
        /// Always allows a second copy and instructions that change billing data. Nothing is read
        /// from boleto.
        /// </summary>
        public void PopulaAcoesPermitidas(Model.Boleto boletoAPI, Entidades.Boleto boleto)
        {
            AcoesPermitidas acoesPermitidas = new Model.AcoesPermitidas();
            acoesPermitidas.emitir_segunda_via = true;
            acoesPermitidas.comandar_instrucao_alterar_dados_cobranca = true;
            boletoAPI.data.acoes_permitidas = acoesPermitidas;
        }

        /// <summary>
        /// Builds the six headers shared by Gerar and Cancelar. The bearer value is read from
        /// configuracao.Autenticacao.ChaveTransacao, so a token such as the one
        /// Login.GerarChaveTransacao returns must already be stored there. The flow and correlation
        /// IDs are the fixed strings "1" and "2" on every request.
        /// </summary>
        private List<ParameterHeader> MontarParameterHeader()
        {
            List<ParameterHeader> parameterHeaders = new List<ParameterHeader>();
            ParameterHeader parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Authorization";
            parameterHeader.Value = "Bearer " + configuracao.Autenticacao.ChaveTransacao;
            parameterHeaders.Add(parameterHeader);
            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "x-itau-apikey";
            parameterHeader.Value = configuracao.DeveloperApplicationKey;
            parameterHeaders.Add(parameterHeader);
            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "Accept";
            parameterHeader.Value = "application/json";
            parameterHeaders.Add(parameterHeader);
            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "x-itau-flowID";
            parameterHeader.Value = "1";
            parameterHeaders.Add(parameterHeader);
            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "x-itau-correlationID";
            parameterHeader.Value = "2";
            parameterHeaders.Add(parameterHeader);
            parameterHeader = new ParameterHeader();
            parameterHeader.Name = "User-Agent";
            parameterHeader.Value = "Evvavex.ERP360";
            parameterHeaders.Add(parameterHeader);

            return parameterHeaders;
        }
    }
}
