/*
 * Builds a 400-column remittance file from a MV_RemessaBoleto. Gerar names the file by
 * TipoArquivo, and GerarRemessa writes a header, one detail record per boleto and a trailer; the
 * content is saved to disk only when asked. A single counter, sequencial, is passed by ref through
 * all three builders and raised before each record is written, so every record ends with its own
 * six-digit line number. The header reads the first boleto, and the details read each boleto in
 * list order.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Sisprime.Layouts
{
    #region SISPRIME 400

    internal class CNAB400
    {
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Same flow as the 240-column builder: name, content, then an optional disk write, with
        /// errors rewrapped as Exception. An empty Boletos list fails in the header, which reads
        /// the first boleto.
        /// </summary>
        internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
        {
            var arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();

            try
            {
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The Sistema name is CB, today's ddMM and .REM, so it depends only on the
                        // day; two files made on the same day get the same name.
                        arquivo.Nome = $"CB{ DateTime.Now:ddMM}.REM";
                        arquivo.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        // The bank number is padded to three digits, followed by the account,
                        // today's ddMMyy and SequencialCobrancaFinnet run together.
                        arquivo.Nome = $"COB.{boleto.NumeroBancoNomenclaturaFinnet:000}.{boleto.ContaCedenteNomenclaturaFinnet}{DateTime.Now:ddMMyy}{ _remessaBoleto.SequencialCobrancaFinnet}.REM";
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            // Counting starts at 0: the header takes 1, the boletos 2 to n+1 and the trailer n+2,
            // so 3 boletos give a trailer numbered 000005.
            int sequencial = 0;

            sb.AppendLine(GerarHeader(boleto, ref sequencial));
            // Append, not AppendLine, since each detail record already ends with a line break.
            sb.Append(GerarDetalhe(ref sequencial));

            sb.AppendLine(GerarTrailer(ref sequencial));

            return sb.ToString();
        }

        /// <summary>
        /// The header record is always numbered 000001, and its widths add up to 400 columns.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;
            sb.Append("0");                                                                                         // 1
            sb.Append("1");                                                                                         // 2
            sb.Append("REMESSA");                                                                                   // 3
            sb.Append("01");                                                                                        // 4
            sb.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));       // 5
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita));       // 9
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper()); // 10
            sb.Append("084");                                                                                       // 11
            sb.Append(FuncoesHelper.FormataCampo("SISPRIME", 15, " ", AlinhametoValor.Esquerda));       // 12
            sb.Append($"{DateTime.Now:ddMMyy}");                                                                    // 13
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));                             // 14
            sb.Append("MX");                                                                                        // 15
            // SequenciaArquivo fills seven digits.
            sb.Append($"{_remessaBoleto.SequenciaArquivo:0000000}");                                                                // 16
            sb.Append(FuncoesHelper.FormataCampo(" ", 277, " ", AlinhametoValor.Esquerda));                            // 17
            sb.Append($"{sequencial:000000}");                                                                                     // 18
            return sb.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            // One builder is reused for every boleto and cleared at the start of each pass.
            StringBuilder sbSeguimentoP = new StringBuilder();
            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                sequencial++;
                sbSeguimentoP.Clear();
                sbSeguimentoP.Append("1");              // 1
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo("0", 19, "0", AlinhametoValor.Esquerda)); // 2
                sbSeguimentoP.Append("0");              // 3
                // Carteira, Agencia, Conta and DigitoConta are zero-padded to 3, 4, 7 and 1
                // columns.
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita)); //4
                sbSeguimentoP.Append("0");              //5
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita)); // 6
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita)); // 7
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita)); // 8
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda)); // 9
                sbSeguimentoP.Append("084");  // 10

                // A positive Multa writes type 2 and the value times 100 in four digits, so 2.5
                // gives 0250; otherwise 0 and 0000 are written.
                if (boleto.Multa > 0)
                {
                    sbSeguimentoP.Append("2"); // 15 Percentual
                    sbSeguimentoP.Append($"{(boleto.Multa*100):0000}"); // 16
                }
                else
                {
                    sbSeguimentoP.Append("0");              // 15 
                    sbSeguimentoP.Append($"0000"); // 16
                }

                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 11, "0", AlinhametoValor.Direita)); // 17

                // Check digit over the first 11 characters of NossoNumero plus the wallet; a
                // shorter NossoNumero is zero-padded on the left first.
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo((new Cobranca.UtilBoleto.DV_Modulo_11()).Sisprime(boleto.NossoNumero.PadLeft(11, '0').Substring(0, 11), boleto.Carteira), 1, "0", AlinhametoValor.Direita)); // 18

                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda)); // 20
                // Each of the two Emitente values writes one digit here.
                switch (boleto.Emitente)
                {
                    case UtilBoleto.Emitente.Cedente:
                        sbSeguimentoP.Append("2");  // 21
                        break;
                    case UtilBoleto.Emitente.Banco:
                        sbSeguimentoP.Append("1");  // 21
                        break;
                }

                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Esquerda)); // 22
                sbSeguimentoP.Append("01");             // 23

                // NumeroDocumento is sent twice: in 25 columns above and in 10 here.
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda)); // 24
                sbSeguimentoP.Append($"{boleto.DataVencimento:ddMMyy}");                                                                    // 25
                // Valor goes in cents over 13 digits: 150.50 gives 0000000015050.
                sbSeguimentoP.Append($"{boleto.Valor * 100:0000000000000}");                                                                    // 26
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));                         // 27
                sbSeguimentoP.Append("01");                                                                                             // 28
                // Aceite is always N in this layout, whatever the boleto holds.
                sbSeguimentoP.Append("N");                                                                                              // 29
                sbSeguimentoP.Append($"{boleto.DataDocumento:ddMMyy}");                                                                     // 30

                // With Protesto set, CodigoProtesto takes two zero-padded digits and
                // NumeroDiasProtesto two more; otherwise four zeros are written.
                if (boleto.Protesto)
                {
                    sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 2, "0", AlinhametoValor.Direita)); // 31
                    sbSeguimentoP.Append($"{boleto.NumeroDiasProtesto:00}"); 
                }
                else
                {
                    sbSeguimentoP.Append("0000"); // 31
                }

                // Daily interest in cents is always written: Valor 300.00 with JurosMora 3 gives
                // 300 × 3 / 100 / 30 = 0.30, written as 0000000000030, and a zero JurosMora gives
                // all zeros.
                sbSeguimentoP.Append($"{boleto.Valor * boleto.JurosMora / 100 / 30 * 100:0000000000000}");                                   // 33

                // Only a positive DescontoPontualidadeValor sends a discount, dated DataVencimento
                // and written in cents; CodigoDesconto is not read here.
                if (boleto.DescontoPontualidadeValor > 0)
                {
                    sbSeguimentoP.Append($"{boleto.DataVencimento:ddMMyy}");                                                                //35
                    sbSeguimentoP.Append($"{ boleto.DescontoPontualidadeValor * 100:0000000000000}");
                }
                else
                {
                    sbSeguimentoP.Append("000000");                                                                                         // 35
                    sbSeguimentoP.Append("0000000000000");  // 36

                }

                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(" ", 13, " ", AlinhametoValor.Esquerda)); // 36

                // A zero or negative ValorAbatimento writes zeros.
                if (boleto.ValorAbatimento > 0)
                    sbSeguimentoP.Append($"{boleto.ValorAbatimento * 100:0000000000000}");  // 37
                else
                    sbSeguimentoP.Append("0000000000000"); // 37

                // A null Cli_CPFCNPJ gives 02, since the lifted comparison is false; 11 or fewer
                // characters give 01.
                sbSeguimentoP.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");                                                                  // 38

                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));    // 39
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); // 40
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); // 41
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda)); // 42
                // Only the digits of Cli_CEP are kept.
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Direita)); // 43
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 20, " ", AlinhametoValor.Esquerda)); // 44
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 38, " ", AlinhametoValor.Esquerda)); // 45
                sbSeguimentoP.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); // 46
                // The record's own line number, taken from the counter raised at the start of this
                // pass.
                sbSeguimentoP.Append($"{sequencial:000000}"); // 48

                sb.AppendLine(sbSeguimentoP.ToString());
            }

            return sb.ToString();
        }

        /// <summary>
        /// The trailer is a 9, 393 blanks and the final line number, 400 columns in all.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;
            sb.Append("9");                                                                                         // 1 
            sb.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));                            // 2
            sb.Append($"{sequencial:000000}");                                                                      // 3

            return sb.ToString();
        }
    }

    #endregion
}
