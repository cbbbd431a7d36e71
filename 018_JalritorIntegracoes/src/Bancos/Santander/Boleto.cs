/*
 * Turns an Entidades.Boleto into a Santander bank-slip request and registers it. Gerar fills a
 * BankSlips model, opens a new workspace through AreaTrabalho, posts the slip into it, and copies
 * the digitable line, barcode, bank number and workspace id back onto the same boleto. Cancelar
 * sends a BAIXAR patch to the workspace saved in IDBoletoAPI, so it needs that value from an
 * earlier Gerar. Along the way DadosRequisicaoAPI collects the request, the response and any error
 * text as a log.
 */
using System;
using System.Globalization;
using Jalritor.Util.API;
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Santander.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Integracoes.Bancos.Helpers;
using Evvavex.Util;

namespace Jalritor.Integracoes.Bancos.Santander
{
    public class Boleto
    {
        private Configuracao _configuracao;
        public Boleto(Configuracao configuracao)
        {
            this._configuracao = configuracao;
        }

        public Entidades.Boleto Gerar(Entidades.Boleto boleto)
        {
            try
            {
                // Clears the log first, so a boleto sent again does not carry a previous attempt's
                // text.
                boleto.DadosRequisicaoAPI = string.Empty;

                Model.BankSlips bankslip = new Model.BankSlips();

                string formatoData = "yyyy-MM-dd";

                if (this._configuracao.Ambiente == Entidades.Ambiente.Producao)
                {
                    bankslip.environment = "PRODUCAO";
                    // In production the NSU is the NossoNumero as cut by TextoHelper.Substring to
                    // 20.
                    bankslip.nsuCode = TextoHelper.Substring(boleto.NossoNumero, 0, 20);
                }
                else
                {
                    bankslip.environment = "TESTE";
                    // The test environment puts "TST" in front of the same cut, so the test NSU is
                    // three characters longer than the production one.
                    bankslip.nsuCode = "TST" + TextoHelper.Substring(boleto.NossoNumero, 0, 20);
                }

                // nsuDate and issueDate both come from DataEmissao in the same yyyy-MM-dd pattern.
                bankslip.nsuDate = boleto.DataEmissao.ToString(formatoData);
                bankslip.covenantCode = TextoHelper.Substring(this._configuracao.CodigoBeneficiario, 0, 9);
                bankslip.bankNumber = TextoHelper.Substring(boleto.NossoNumero, 0, 13);
                // Spaces are removed after the cut to 15, so the result can be shorter than 15.
                bankslip.clientNumber = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(boleto.NumeroFinanceiroTitulos, 0, 15).Replace(" ", "");
                bankslip.dueDate = boleto.DataVencimento.ToString(formatoData);
                bankslip.issueDate = boleto.DataEmissao.ToString(formatoData);
                // Formatted with the invariant culture, so the amount is always dotted, e.g.
                // "1234.50".
                bankslip.nominalValue = boleto.Valor.ToString("0.00", CultureInfo.InvariantCulture);
                bankslip.documentKind = "DUPLICATA_MERCANTIL";
                bankslip.paymentType = "REGISTRO";
                // A blank or whitespace CNPJ picks CPF for both type and number; otherwise the
                // CNPJ is sent and the CPF is ignored.
                bankslip.payer = new Model.Payer()
                {
                    documentType = (string.IsNullOrWhiteSpace(boleto.Cliente.CNPJ) ? "CPF" : "CNPJ"),
                    documentNumber = (string.IsNullOrWhiteSpace(boleto.Cliente.CNPJ) ? boleto.Cliente.CPF : boleto.Cliente.CNPJ),
                    name = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(boleto.Cliente.Nome, 0, 40),
                    address = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(boleto.Cliente.Endereco, 0, 40),
                    neighborhood = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(boleto.Cliente.Bairro, 0, 30),
                    city = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(boleto.Cliente.Cidade, 0, 20),
                    state = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(boleto.Cliente.UF, 0, 2),
                    zipCode = FormatHelper.CEP(boleto.Cliente.CEP),
                };

                // No discount object is sent unless ValorDesconto is above zero.
                Model.Discount desconto = null;
                if (boleto.ValorDesconto > 0)
                {
                    desconto = new Model.Discount();

                    switch (boleto.TipoDesconto)
                    {
                        case TipoDeDesconto.Valorfixo:
                            desconto.type = "VALOR_DATA_FIXA";
                            // Only the fixed-value type carries a limit date; the per-day types
                            // send just the value.
                            desconto.discountOne = new Model.DiscountOne() { value = boleto.ValorDesconto, limitDate = boleto.DataExpiracaoDesconto.ToString(formatoData) };
                            break;

                        case TipoDeDesconto.ValorPorDiaAntecipacao:
                            desconto.type = "VALOR_DIA_CORRIDO";
                            desconto.discountOne = new Model.DiscountOne() { value = boleto.ValorDesconto };
                            break;

                        case TipoDeDesconto.ValorPorAntecipacaoDiaUtil:
                            desconto.type = "VALOR_DIA_UTIL";
                            desconto.discountOne = new Model.DiscountOne() { value = boleto.ValorDesconto };
                            break;

                        default:
                            // The Discount constructor already made a DiscountOne, so this case
                            // still sends an empty discountOne with value 0.
                            desconto.type = "ISENTO";
                            break;
                    }
                }

                bankslip.discount = desconto;

                // Fine fields stay null unless the percentage is positive; when set, the fine day
                // count is "0".
                if (boleto.PorcentagemMulta > 0)
                {
                    bankslip.finePercentage = boleto.PorcentagemMulta.ToString("0.00", CultureInfo.InvariantCulture);
                    bankslip.fineQuantityDays = "0";
                }

                // Interest and deduction follow the same rule: left null when zero or below,
                // otherwise written as invariant "0.00" text.
                if (boleto.PorcentagemJurosMora > 0)
                    bankslip.interestPercentage = boleto.PorcentagemJurosMora.ToString("0.00", CultureInfo.InvariantCulture);

                if (boleto.ValorAbatimento > 0)
                    bankslip.deductionValue = boleto.ValorAbatimento.ToString("0.00", CultureInfo.InvariantCulture);

                // CodigoProtesto 1 means calendar days and 2 means business days; any other code
                // sends SEM_PROTESTO with no day count.
                switch (boleto.CodigoProtesto)
                {
                    case 1:
                        bankslip.protestType = "DIAS_CORRIDOS";
                        bankslip.protestQuantityDays = boleto.NumeroDiasProtesto.ToString();
                        break;

                    case 2:
                        bankslip.protestType = "DIAS_UTEIS";
                        bankslip.protestQuantityDays = boleto.NumeroDiasProtesto.ToString();
                        break;

                    default:
                        bankslip.protestType = "SEM_PROTESTO";
                        break;
                }

                string jsonBoleto = JsonHelper.SerializeObject(bankslip);

                // A new workspace is opened for every slip, and its id is used both in the URL and
                // as IDBoletoAPI.
                string idBoletoAPI = new AreaTrabalho(this._configuracao).Cadastrar();

                Comunicacao comunicacao = new Comunicacao(this._configuracao.URLAPIBoletos, "/collection_bill_management/v2/workspaces/" + idBoletoAPI + "/bank_slips", "");

                // The request is logged before posting, so it stays in the log even if the post
                // fails.
                boleto.DadosRequisicaoAPI = "Request: " + jsonBoleto + Environment.NewLine;

                string respostaBoleto = comunicacao.asCertificado(this._configuracao.Certificado).asParameterHeader(new Santander(this._configuracao).MontaParameterHeaders()).PostJsonAsync(jsonBoleto);

                boleto.DadosRequisicaoAPI += "Response: " + respostaBoleto + Environment.NewLine;

                Model.BankSlipsResponse response = JsonHelper.DeserializeObject<Model.BankSlipsResponse>(respostaBoleto);

                // The PIX QR field is cleared rather than filled from the response.
                boleto.QRCodePIX = string.Empty;
                boleto.LinhaDigitavel = response.digitableLine;
                boleto.CodigoBarras = response.barcode;
                // NossoNumero is replaced by the bank number the API returns, which may differ
                // from the one sent.
                boleto.NossoNumero = response.bankNumber;
                boleto.IDBoletoAPI = idBoletoAPI;
            }
            catch (Exception ex)
            {
                // The log gets both the adjusted message and the raw one; the exception is
                // rethrown, so the boleto is not returned but its log survives on the caller's
                // object.
                string mensagemErro = ErrosHelper.AjustaMensagemErro(ex.Message);
                boleto.DadosRequisicaoAPI += "Mensagem Erro: " + mensagemErro + Environment.NewLine;
                boleto.DadosRequisicaoAPI += "Exception: " + ex.Message;
                throw new Exception(mensagemErro, ex);
            }

            return boleto;
        }

        public string Cancelar(BoletoCancelamento boletoCancelamento)
        {
            try
            {
                Model.BankSlipsCancel bankSlipsCancel = new Model.BankSlipsCancel();

                bankSlipsCancel.covenantCode = this._configuracao.CodigoBeneficiario;
                bankSlipsCancel.bankNumber = boletoCancelamento.NossoNumero;
                bankSlipsCancel.operation = "BAIXAR";

                string jsonCancelamento = JsonHelper.SerializeObject(bankSlipsCancel);
                Comunicacao comunicacao = new Comunicacao(this._configuracao.URLAPIBoletos, "/collection_bill_management/v2/workspaces/" + boletoCancelamento.IDBoletoAPI + "/bank_slips", "");
                // The patch response is not read; success is shown only by the absence of an
                // exception.
                comunicacao.asCertificado(this._configuracao.Certificado).asParameterHeader(new Santander(this._configuracao).MontaParameterHeaders()).PatchJsonAsync(jsonCancelamento);
            }
            catch (Exception ex)
            {
                throw new Exception(ErrosHelper.AjustaMensagemErro(ex.Message), ex);
            }

            // Always returns an empty string on success.
            return string.Empty;
        }
    }
}
