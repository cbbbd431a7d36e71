/*
 * Generates a boleto's collection data in one of two ways. When the payment intermediary is
 * PulsarPay, it copies the boleto and its client into the integration library's Configuracao and
 * Boleto objects, calls GerarBoleto, and copies the returned client code, integration flag, IDs,
 * link, nosso número, digitable line, barcode and API token back onto the same boleto. Otherwise
 * it runs ValidarCampos and passes the boleto by ref to the bank-specific generator chosen by
 * NumeroBanco. The input object is filled in and also returned.
 */
using System;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Emissao;
using Jalritor.Integracoes.IntermediadorPagamento;
using Jalritor.Integracoes.IntermediadorPagamento.Entidades;

namespace Jalritor.Boleto.Cobranca
{
    public class EmissaoBoleto
    {
        /// <summary>
        /// Gera o código de barras e linha digitável
        /// </summary>
        public Entidades.MV_Boleto Gerar(Entidades.MV_Boleto boleto)
        {
            // Every exception raised below, including the validation messages, is caught here and
            // rethrown as a new Exception.
            try
            {
                // The PulsarPay branch never calls ValidarCampos, so emitter, bank and account
                // fields are not required for it.
                if (boleto.IntermediadorPagamento == UtilBoleto.IntermediadorPagamento.PulsarPay)
                {
                    // All credentials and the environment come from the boleto's intermediary
                    // fields; TipoAmbiente is converted to an integer and then to TipoDeAmbiente.
                    Configuracao configPulsarPay = new Configuracao
                    {
                        IntermediadorPagamento = TipoDeIntermediadorPagamento.PulsarPay,
                        Senha = boleto.IntermediadorPagamentoSenha,
                        TipoAmbiente = EnumHelper.RetornaEnum<TipoDeAmbiente>(boleto.IntermediadorPagamentoTipoAmbiente.Int()),
                        Token = boleto.IntermediadorPagamentoToken,
                        TokenAPI = boleto.IntermediadorPagamentoTokenAPI
                    };

                    // The client's CPF and CNPJ are both set from the same Cli_CPFCNPJ value
                    // passed through SomenteNumeros, and both PulsarPay client codes are converted
                    // to integers through object.
                    Jalritor.Integracoes.IntermediadorPagamento.Entidades.Boleto boletoPulsarPay = new Jalritor.Integracoes.IntermediadorPagamento.Entidades.Boleto
                    {
                        NumeroFinanceiroTitulos = boleto.NumeroDocumento,
                        CodFinanceiroTitulos = boleto.Cod.ToString(),
                        DataVencimento = boleto.DataVencimento,
                        Valor = boleto.Valor,
                        Abatimento = boleto.ValorAbatimento,
                        Mensagem = boleto.Mensagem,
                        Juros = boleto.JurosMora,
                        Multa = boleto.Multa,
                        IDCarteira = ((decimal)boleto.IntermediadorPagamentoIDCarteira).Int(),
                        Cliente = new Cliente
                        {
                            Cod = boleto.Cli_Cod,
                            Nome = boleto.Cli_NomeRazaoSocial,
                            CPF = boleto.Cli_CPFCNPJ.SomenteNumeros(),
                            CNPJ = boleto.Cli_CPFCNPJ.SomenteNumeros(),
                            DataNascimento = boleto.Cli_DataNascimento,
                            Email = boleto.Cli_Email,
                            Telefone = boleto.Cli_Telefone.SomenteNumeros(),
                            CEP = boleto.Cli_CEP,
                            Bairro = boleto.Cli_Bairro,
                            Endereco = boleto.Cli_Endereco,
                            EnderecoNumero = boleto.Cli_Numero.Int(),
                            EnderecoComplemento = boleto.Cli_Complemento,
                            CodigoIBGE = boleto.Cli_CodCidadeIBGE,
                            CodigoClientePulsarPay = ((object)boleto.CodigoClientePulsarPay).Int(),
                            CodClientesEmpresasPulsarPay = ((object)boleto.CodClienteEmpresaPulsarPay).Int(),
                            DataUltimaAlteracao = boleto.Cli_DataUltimaAlteracao,
                            DataUltimaIntegracaoPulsarPay = FormatHelper.Data(boleto.DataUltimaIntegracaoPulsarPay, FormatHelper.FormatData.yyyyMMdd).Date(),
                            TipoPessoa = EnumHelper.RetornaEnum<TipoDePessoa>(boleto.Cli_TipoPessoa.Int())
                        }
                    };

                    var intermediadorPagamento = new IntermediadorPagamento(configPulsarPay);

                    // The call's returned Boleto replaces the local one, and the write-back below
                    // reads only from that returned object.
                    boletoPulsarPay = intermediadorPagamento.GerarBoleto(boletoPulsarPay);

                    // Storing the PulsarPay client code and integration flag on the boleto lets a
                    // later call send them back through CodigoClientePulsarPay and
                    // CodClienteEmpresaPulsarPay.
                    boleto.CodigoClientePulsarPay = boletoPulsarPay.Cliente.CodigoClientePulsarPay;
                    boleto.ClienteIntegradoPulsarPay = boletoPulsarPay.Cliente.Integrado;
                    boleto.IntermediadorPagamentoIDBoleto = boletoPulsarPay.IDPulsarPay.Int();
                    boleto.IntermediadorPagamentoLinkBoleto = boletoPulsarPay.LinkBoletoPulsarPay;
                    boleto.NossoNumero = boletoPulsarPay.NossoNumeroPulsarPay;
                    boleto.LinhaDigitavel = boletoPulsarPay.LinhaDigitavelPulsarPay.SomenteNumeros();
                    // The token is read from the intermediary instance after the call, not from
                    // the configuration built above.
                    boleto.IntermediadorPagamentoTokenAPI = intermediadorPagamento.tokenAPI;
                    boleto.CodigoBarras = boletoPulsarPay.CodigoBarras;

                }
                else
                {
                    // Validation throws on the first missing field, so the caller sees only one
                    // message at a time.
                    ValidarCampos(boleto);
                    // A NumeroBanco that matches no case leaves the boleto unchanged and raises no
                    // error.
                    switch (boleto.NumeroBanco)
                    {
                        case UtilBoleto.Bancos.BancodoBrasil:
                            // Each generator receives the boleto by ref and fills it in; this
                            // method then returns the same variable at the end.
                            new BancodoBrasil().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.Banrisul:
                            new Banrisul().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.UnicredVR:
                        // Both Unicred codes share a single generator.
                        case UtilBoleto.Bancos.UnicredRS:
                            new Unicred().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.Caixa:
                            new Caixa().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.Itau:
                            new Itau().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.Sicredi:
                            new Sicredi().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.Bradesco:
                            new Bradesco().GerarBoleto(ref boleto);
                            break;
                        case UtilBoleto.Bancos.Sicoob:
                            new Sicoob().GerarBoleto(ref boleto);
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the original message and inner exception are carried into the new
                // Exception.
                throw new Exception(ex.Message,ex.InnerException);
            }

            return boleto;
        }

        /// <summary>
        /// Checks the fields in a fixed order and throws a plain Exception with a Portuguese
        /// message on the first failure. String fields are rejected when null or empty, but
        /// whitespace-only values pass.
        /// </summary>
        private void ValidarCampos(Entidades.MV_Boleto boleto)
        {
            if (string.IsNullOrEmpty(boleto.Emi_RazaoSocial))
                throw new Exception("Razão Social do emitente não informada.");

            if (string.IsNullOrEmpty(boleto.Emi_CNPJ))
                throw new Exception("CNPJ do emitente não informado.");

            if (string.IsNullOrEmpty(boleto.Emi_Cidade))
                throw new Exception("Cidade do emitente não informada.");

            if (string.IsNullOrEmpty(boleto.Emi_Endereco))
                throw new Exception("Endereço do emitente não informado.");

            if (string.IsNullOrEmpty(boleto.Cli_NomeRazaoSocial))
                throw new Exception("Nome/Razão Social do cliente não informada.");

            // The guarantor's CPF/CNPJ is required only when a guarantor name is present; without
            // a name, neither field is checked.
            if (!string.IsNullOrEmpty(boleto.Aval_NomeRazaoSocial))
                if (string.IsNullOrEmpty(boleto.Aval_CPFCNPJ))
                    throw new Exception("CPF/CNPJ do cliente não informado.");

            if (string.IsNullOrEmpty(boleto.Cli_Cidade))
                throw new Exception("Cidade do cliente não informada.");

            if (string.IsNullOrEmpty(boleto.Cli_Endereco))
                throw new Exception("Endereço do cliente não informado.");

            // A bank number of zero counts as not informed.
            if (boleto.NumeroBanco == 0 || boleto.NumeroBanco.Equals("0"))
                throw new Exception("Código do banco não informado.");

            if (string.IsNullOrEmpty(boleto.Agencia))
                throw new Exception("Agência não informada.");

            if (string.IsNullOrEmpty(boleto.Conta))
                throw new Exception("Conta não informada.");

            if (string.IsNullOrEmpty(boleto.NumeroDocumento))
                throw new Exception("Número do documento não informado.");

            // A date left at DateTime.MinValue, the default for an unset DateTime, counts as
            // missing.
            if (boleto.DataDocumento == DateTime.MinValue)
                throw new Exception("Data do documento não foi informada.");

            if (boleto.DataVencimento == DateTime.MinValue)
                throw new Exception("Data de vencimento do documento não foi informada.");

            // A value of zero or below is rejected, so 0.01 passes and 0 fails.
            if (boleto.Valor <= 0)
                throw new Exception("Valor do documento não foi informado.");

            // The protest code must be strictly positive; 0 and negative codes both fail.
            if (!(boleto.CodigoProtesto > 0))
                throw new Exception("Código de protesto não foi informado.");

            if (string.IsNullOrEmpty(boleto.Aceite))
                throw new Exception("Aceite não foi informado.");

            if (string.IsNullOrEmpty(boleto.CodigoCedente))
                throw new Exception("Código do cendente não informado.");

            if (string.IsNullOrEmpty(boleto.Convenio))
                throw new Exception("Número do convênio não informado.");

            if (string.IsNullOrEmpty(boleto.Carteira))
                throw new Exception("Carteira não informada.");

            // Only zero is rejected here, so any non-zero interest code passes.
            if (boleto.CodigoJurosMora == 0)
                throw new Exception("Código de juros não informado.");

        }
    }
}
