/*
 * Builds a CNAB 240 remittance file for Banco Sofisa from an MV_RemessaBoleto. Gerar names the
 * file from the first slip and the file type. GerarRemessa then writes one line each for the file
 * header, the batch header, the detail segments of every slip, the batch trailer and the file
 * trailer, in that order. The file name and the header and trailer fields come from the first slip
 * only. A single counter, passed by ref through GerarDetalhe to the P, Q and R builders, numbers
 * the detail records, and both trailers derive their record counts from its final value. Some
 * builders write defaults back onto the slips they read.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Sofisa.Layouts
{
    using Evvavex.Util;
    using Jalritor.Boleto.Cobranca.Entidades;
    using Jalritor.Boleto.Cobranca.UtilBoleto;
    using Jalritor.Boleto.Entidades;
    using System;
    using System.Linq;
    using System.Text;

    internal class CNAB240
    {
        /// <summary>
        /// The remittance set by the constructor; its Boletos, TipoArquivo, SequenciaArquivo and
        /// GravarArquivo drive every step.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                // Only the first slip feeds the file name, headers and trailers; with an empty
                // Boletos list this is null, and the first member access below throws, which the
                // catch rewraps.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();

                // Only Sistema and Finnet set Nome and Extensao; any other TipoArquivo leaves them
                // unset while the content is still built.
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name is the CodigoCedente substring from 0 of length 5, then the
                        // month code from MesArquivo, then the two-digit day of month, then .REM.
                        arquivo.Nome = string.Format("{0}{1}{2:dd}.REM",
                                                    TextoHelper.Substring(boleto.CodigoCedente, 0, 5),
                                                    FuncoesHelper.MesArquivo(),
                                                    DateTime.Now);
                        arquivo.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        // The bank number padded to three digits (7 gives 007), the Finnet
                        // account, today as ddMMyy and the Finnet sequence, wrapped in COB. and
                        // .REM.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                                                    boleto.NumeroBancoNomenclaturaFinnet,
                                                    boleto.ContaCedenteNomenclaturaFinnet,
                                                    DateTime.Now,
                                                    _remessaBoleto.SequencialCobrancaFinnet);

                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                // The disk write is optional; the path GravarArquivoDisco returns becomes
                // Diretorio, which otherwise stays unset.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Keeps the message and the original exception as InnerException, so callers
                // always see the base Exception type.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder strRetorno = new StringBuilder();
            // Detail record counter; it starts at 0 and ends equal to the number of P, Q and R
            // segments written, which both trailers need.
            int sequencial = 0;

            // Header Arquivo
            strRetorno.AppendLine(GerarHeader(boleto));
            // Header Lote
            strRetorno.AppendLine(GerarHeaderLote(boleto));
            // Detalhe
            strRetorno.Append(GerarDetalhe(ref sequencial));

            // Trailler Lote
            strRetorno.AppendLine(GerarTrailerLote(boleto, sequencial));
            // Trailler Arquivo
            strRetorno.AppendLine(GerarTrailer(boleto, sequencial));

            return strRetorno.ToString();
        }

        /// <summary>
        /// File header, record type 0 in batch 0000; fixed-width fields are fitted by FormataCampo
        /// with the fill character and alignment given in each call.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder header = new StringBuilder();

            header.AppendFormat("{0:000}", boleto.NumeroBanco);
            header.Append("0000");
            header.Append("0");
            header.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // 1 when the issuer document has 11 characters or fewer, otherwise 2; a null Emi_CNPJ
            // makes the lifted comparison false and gives 2.
            header.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia.SomenteNumeros(), 6, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Conta.SomenteNumeros(), 14, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            header.Append(FuncoesHelper.FormataCampo("BANCO SOFISA", 30, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            header.Append("1");
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            header.AppendFormat("{0:HHmmss}", DateTime.Now);
            // SequenciaArquivo padded to six digits; 42 gives 000042.
            header.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            header.Append("040");
            header.Append("01600");
            header.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Esquerda));

            return header.ToString();
        }

        /// <summary>
        /// Batch header for batch 0001 with operation R; the issuer document here takes 15 digits,
        /// one more than in the file header.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder header = new StringBuilder();

            header.AppendFormat("{0:000}", boleto.NumeroBanco);
            header.Append("0001");
            header.Append("1");
            header.Append("R");
            header.Append("01");
            header.Append("  ");
            header.Append("030");
            header.Append(" ");
            header.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia.SomenteNumeros(), 6, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Conta.SomenteNumeros(), 14, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            header.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Esquerda));
            header.Append("00000000");
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            header.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return header.ToString();
        }

        /// <summary>
        /// Writes P and Q for every slip and R only when Multa is above 0, so each slip adds 2 or 3
        /// to sequencial; three slips, one with a fine, end at 7.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                // Detalhe Segmento P
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));

                // Detalhe Segmento Q
                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                // Detalhe Segmento R
                if (boleto.Multa > 0)
                    detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment P carries one slip's collection data; the counter is raised before use, so the
        /// first P of the file gets 00001.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial++;

            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);
            detalhe.Append("0001");
            detalhe.Append("3");
            detalhe.AppendFormat("{0:00000}", sequencial);
            detalhe.Append("P");

            detalhe.Append(" ");
            detalhe.Append("01");
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Agencia.SomenteNumeros(), 6, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Conta.SomenteNumeros(), 14, "0", AlinhametoValor.Direita));

            // The 20-column title identification: fixed fields when BancoVinculado is 10, the
            // slip's number otherwise.
            if (boleto.BancoVinculado == 10)
            {
                detalhe.Append("4");
                detalhe.Append("115");
                detalhe.Append("00");
                detalhe.Append("000");
                // 4, 115, 00, 000 and 11 zeros fill 1+3+2+3+11 = 20 columns, the same width as the
                // NossoNumero branch.
                detalhe.Append(FuncoesHelper.FormataCampo("0", 11, "0", AlinhametoValor.Esquerda));
            }
            else
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda));

            // Carteira is appended unpadded, so the position of every later column depends on its
            // length.
            detalhe.Append(boleto.Carteira);

            detalhe.Append("1");
            detalhe.Append("1");
            detalhe.Append("2");
            detalhe.Append("2");

            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Amount in cents over 15 digits; 123.45 becomes 000000000012345.
            detalhe.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            detalhe.Append("000000");
            detalhe.Append("02");
            // The default N is stored on the slip itself, so the caller's object is changed too.
            if (String.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            detalhe.Append(boleto.Aceite);
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            // Code 0 is replaced by 3 on the slip even when no interest is charged, and the change
            // stays on the caller's object.
            if (boleto.CodigoJurosMora == 0) boleto.CodigoJurosMora = 3;
            // With interest, the code, the due date as start date and an amount follow; without
            // it, code 3, a zero date and a zero amount keep the same width.
            if (boleto.JurosMora > 0)
            {
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                // 1 – Valor por Dia
                if (boleto.CodigoJurosMora == 1)
                {
                    // Converts a monthly percentage into a daily amount; JurosMora on the slip is
                    // left as it was. For example, 100.00 at 3% gives 100*3/100/30 = 0.10, which
                    // is written as 000000000000010.
                    var jurosMoraValor = ((boleto.Valor * boleto.JurosMora) / 100 / 30).Round(2);      // Arredonda ATÉ 2 CASAS DECIMAIS
                    detalhe.AppendFormat("{0:000000000000000}", jurosMoraValor * 100);
                }
                else
                {
                    // Codes other than 1 write JurosMora times 100000; 2.5 becomes
                    // 000000000250000.
                    detalhe.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100000);
                }
            }
            else
            {
                detalhe.Append("3");
                detalhe.Append("00000000");
                detalhe.Append("000000000000000");
            }

            // Discount code; when it is above 0 the due date and an amount chosen by the code
            // follow, and when it is 0 a zero date and a zero amount follow.
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            if (boleto.CodigoDesconto > 0)
            {
                detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        // Code 1: fixed discount value in cents.
                        detalhe.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        // Code 2: percentage times 100; 5 becomes 000000000000500.
                        detalhe.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                    case 4:
                        // Codes 3 and 4: daily amount from a monthly percentage of Valor; 200.00
                        // at 1.5% gives 200*1.5/100/30 = 0.10, written as 000000000000010.
                        detalhe.AppendFormat("{0:000000000000000}", (((boleto.Valor * boleto.DescontoAntecipacao) / 100 / 30).Round(2)) * 100);
                        break;
                    case 5:
                        // Code 5: DescontoAntecipacao spread over 30 days and rounded to cents;
                        // 6.00 gives 0.20, written as 000000000000020.
                        detalhe.AppendFormat("{0:000000000000000}", ((boleto.DescontoAntecipacao / 30).Round(2)) * 100);
                        break;
                }
            }
            else
            {
                detalhe.Append("00000000");
                detalhe.Append("000000000000000");
            }

            detalhe.Append("000000000000000");
            // Abatement in cents, in the same 15-digit form as the amount.
            detalhe.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            // NumeroDocumento is written a second time, here 25 columns wide.
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));

            // With protest, a one-digit code and the days padded to two digits (5 gives 05)
            // follow; without it, three zeros keep the width.
            if (boleto.Protesto)
            {
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                detalhe.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                detalhe.Append("0");
                detalhe.Append("00");
            }
            
            detalhe.Append("2");
            detalhe.Append("000");
            detalhe.Append("09");
            detalhe.Append("0000000000");
            detalhe.Append(" ");

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment Q carries the payer and guarantor data; it takes the counter value right after
        /// its P.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial++;

            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);
            detalhe.Append("0001");
            detalhe.Append("3");
            detalhe.AppendFormat("{0:00000}", sequencial);
            detalhe.Append("Q");

            detalhe.Append(" ");
            detalhe.Append("01");
            // Payer type follows the same rule as the issuer's: 11 characters or fewer gives 1,
            // and longer or null gives 2.
            detalhe.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with spaces and trimmed; null parts count
            // as empty, and an empty number still leaves a double space between street and
            // complement.
            detalhe.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            // CEP stripped to digits and fitted to 8 columns with zero fill.
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            // The guarantor block is filled only when Aval_NomeRazaoSocial has text; otherwise 0,
            // 15 zeros and 40 spaces keep the same 56 columns.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                detalhe.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                detalhe.Append("0");
                detalhe.Append("000000000000000");
                detalhe.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            }

            // The correspondent bank's code: 033 for BancoVinculado 10, zeros otherwise.
            if (boleto.BancoVinculado == 10)
                detalhe.Append("033");
            else
                detalhe.Append("000");
            
            // NossoNumero is written here for every slip, including those whose P record used the
            // fixed identification.
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment R is written only for slips with a fine: fine code 2, a date and the Multa
        /// amount, with the rest zeros or blanks.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial++;

            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);
            detalhe.Append("0001");
            detalhe.Append("3");
            detalhe.AppendFormat("{0:00000}", sequencial);
            detalhe.Append("R");

            detalhe.Append(" ");
            detalhe.Append("01");
            detalhe.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            detalhe.Append("2");
            // The fine date is the day after the due date; a slip due on the last day of a month
            // gets the first day of the next.
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
            // Multa times 10000; 2 becomes 000000000020000.
            detalhe.AppendFormat("{0:000000000000000}", boleto.Multa * 10000);
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 23, " ", AlinhametoValor.Esquerda));
            detalhe.Append("0");
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            return detalhe.ToString();
        }

        /// <summary>
        /// Batch trailer for batch 0001, record type 5.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder trailler = new StringBuilder();

            trailler.AppendFormat("{0:000}", boleto.NumeroBanco);
            trailler.Append("0001");
            trailler.Append("5");
            trailler.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // Records in the batch are the detail lines plus the batch header and trailer;
            // sequencial 7 gives 000009.
            trailler.AppendFormat("{0:000000}", sequencial + 2);
            trailler.Append(FuncoesHelper.FormataCampo("0", 92, "0", AlinhametoValor.Esquerda));
            trailler.Append(FuncoesHelper.FormataCampo(" ", 125, " ", AlinhametoValor.Esquerda));

            return trailler.ToString();
        }

        /// <summary>
        /// File trailer, batch 9999 record type 9, with a fixed batch count of 1.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder trailler = new StringBuilder();

            trailler.AppendFormat("{0:000}", boleto.NumeroBanco);
            trailler.Append("9999");
            trailler.Append("9");
            trailler.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            trailler.Append("000001");
            // Records in the file are the detail lines plus the file header, batch header, batch
            // trailer and file trailer; sequencial 7 gives 000011.
            trailler.AppendFormat("{0:000000}", sequencial + 4);
            trailler.Append(FuncoesHelper.FormataCampo("0", 6, " ", AlinhametoValor.Esquerda));
            trailler.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return trailler.ToString();
        }
    }
}
