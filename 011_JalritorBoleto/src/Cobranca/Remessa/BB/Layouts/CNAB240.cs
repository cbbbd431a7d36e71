/*
 * Builds a fixed-width CNAB 240 remittance file for a batch of boletos and can also write it to
 * disk. Gerar names the file from the first boleto and the file type, then calls GerarRemessa.
 * GerarRemessa writes the file header, the lot header, the detail records, the lot trailer and the
 * file trailer, in that order, each on its own line. One counter is passed by reference through
 * the P, Q and R segment builders. Both trailers take their record counts from that counter.
 * Header and trailer fields come only from the first boleto. The P segment builder also writes
 * default values back onto the boletos it formats.
 */
using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;

namespace Jalritor.Boleto.Cobranca.Remessa.BB.Layouts
{
    internal class CNAB240
    {
        /// <summary>
        /// Source of the boletos and of every file-level setting (file type, sequence numbers,
        /// accent removal, disk writing); the boletos in it are changed by GerarDetalheSegmentoP
        /// while the file is built.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto { get; set; }

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Returns the name, extension, content and, when writing is requested, the directory of
        /// the generated file. An empty boleto list leaves boleto null, so the first member access
        /// throws and the catch below wraps that error.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();
            try
            {
                // Only this first boleto feeds the file name, the headers and the trailers; every
                // boleto feeds the detail records.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Joins the first five characters of CodigoCedente, the Carteira, the
                        // month text from MesArquivo and the two-digit day, with ".CRM" already
                        // inside the name. Any file type other than the two listed here leaves
                        // Nome and Extensao unset.
                        arquivo.Nome = string.Format("{0}{1}{2}{3:dd}.CRM",
                                                    TextoHelper.Substring(boleto.CodigoCedente, 0, 5),
                                                    boleto.Carteira,
                                                    FuncoesHelper.MesArquivo(),
                                                    DateTime.Now);
                        arquivo.Extensao = Extencion.CRM;
                        break;

                    case TipoArquivo.Finnet:
                        // Example: bank number 1 gives "COB.001." followed by the account text,
                        // the date as ddMMyy and the Finnet sequence, ending in ".REM".
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                                                    boleto.NumeroBancoNomenclaturaFinnet,
                                                    boleto.ContaCedenteNomenclaturaFinnet,
                                                    DateTime.Now,
                                                    _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                // The content is built before the disk write because the write needs the finished
                // text.
                arquivo.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Rethrows with the same message and keeps the original exception as the inner
                // exception.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        /// <summary>
        /// The counter starts at zero and holds the number of detail records once GerarDetalhe
        /// returns. Both trailers depend on that value, so the details must be generated before
        /// either trailer.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder registro = new StringBuilder();
            int sequencial = 0;

            registro.AppendLine(GerarHeader(boleto));
            registro.AppendLine(GerarHeaderLote(boleto));
            // Append, not AppendLine, because GerarDetalhe already ends every segment with a line
            // break.
            registro.Append(GerarDetalhe(ref sequencial));
            registro.AppendLine(GerarTrailerLote(boleto, sequencial));
            registro.AppendLine(GerarTrailer(boleto, sequencial));

            return registro.ToString();
        }

        /// <summary>
        /// File header record, built from the first boleto and the file sequence number.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder registro = new StringBuilder();

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("0000");
            registro.Append("0");
            registro.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // Eleven characters or fewer give "1", and longer values give "2". A null Emi_CNPJ
            // makes the lifted comparison false, so it also gives "2".
            registro.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            registro.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            // Example: a Convenio whose Int() value is 1234567 and Carteira "17" give
            // "001234567001417", 15 characters, which FormataCampo fits into a 20-character field.
            registro.Append(FuncoesHelper.FormataCampo(string.Format("{0:000000000}0014{1}", boleto.Convenio.Int(), boleto.Carteira), 20, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            registro.Append(" ");
            registro.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            registro.Append(FuncoesHelper.FormataCampo("BANCO DO BRASIL", 30, " ", AlinhametoValor.Esquerda).ToUpper());
            registro.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            registro.Append("1");
            registro.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            registro.AppendFormat("{0:HHmmss}", DateTime.Now);
            // The file sequence uses six digits here but eight digits in the lot header.
            registro.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            registro.Append("082");
            registro.Append("01600");
            registro.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return registro.ToString();
        }

        /// <summary>
        /// Lot header record. It repeats the issuer data from the file header, but the CNPJ field
        /// here is 15 characters wide instead of 14.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder registro = new StringBuilder();

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("0001");
            registro.Append("1");
            registro.Append("R");
            registro.Append("01");
            registro.Append("00");
            registro.Append("040");
            registro.Append(" ");
            // Same "1"/"2" rule as the file header, so a null Emi_CNPJ again gives "2".
            registro.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            registro.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(string.Format("{0:000000000}0014{1}", boleto.Convenio.Int(), boleto.Carteira), 20, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            registro.Append(" ");
            registro.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            registro.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));
            // Same SequenciaArquivo as the file header, written with eight digits.
            registro.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            registro.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            registro.Append("00000000");
            registro.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return registro.ToString();
        }

        /// <summary>
        /// Every boleto gets a P and a Q segment, and an R segment is added only when Multa is
        /// above zero. Example: two boletos, one with a fine, give five segments and leave the
        /// counter at 5.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder registro = new StringBuilder();
            
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                registro.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                registro.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                if (boleto.Multa > 0M)
                    registro.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return registro.ToString();
        }

        /// <summary>
        /// The counter is raised before it is written, so the first segment in the file is numbered
        /// 00001. The numbering continues across all boletos and all segment types.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder registro = new StringBuilder();

            sequencial += 1;

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("0001");
            registro.Append("3");
            registro.AppendFormat("{0:00000}", sequencial);
            registro.Append("P");
            registro.Append(" ");
            registro.Append("01");
            registro.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            registro.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            registro.Append(" ");
            registro.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda));
            // A CodigoCarteira of zero or less falls back to "7".
            registro.Append(boleto.CodigoCarteira > 0 ? boleto.CodigoCarteira.ToString() : "7");
            registro.Append(boleto.Registro ? "1" : "2");
            registro.Append("2");

            // Two digits are written only for Cedente and for Banco.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    registro.Append("2");
                    registro.Append("2");
                    break;
                case Emitente.Banco:
                    registro.Append("1");
                    registro.Append("1");
                    break;
            }

            registro.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            registro.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Amounts are written in cents with no decimal point. Example: 150.75 becomes 15075,
            // printed as "000000000015075".
            registro.AppendFormat("{0:000000000000000}", (boleto.Valor * 100));
            registro.Append("00000");
            registro.Append(" ");
            registro.Append("02");

            // The default is stored on the boleto itself, so the caller sees "N" after the file is
            // built.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";

            registro.Append(FuncoesHelper.FormataCampo(boleto.Aceite, 1, " ", AlinhametoValor.Esquerda));
            registro.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);

            // Like Aceite, this default of 3 is written back onto the boleto. It matters only when
            // JurosMora is above zero, because the else branch below writes "3" on its own.
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3;

            if (boleto.JurosMora > 0M)
            {
                registro.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                registro.Append("00000000");

                // For code 1 the percentage is turned into a money amount for the file only;
                // JurosMora keeps the rate. Example: value 200.00 and rate 2 give 4.00, written as 400.
                if (boleto.CodigoJurosMora == 1)
                {
                    registro.AppendFormat("{0:000000000000000}", ((boleto.Valor * boleto.JurosMora / 100M).Round(2) * 100));
                }
                else
                {
                    // Codes other than 1 write the JurosMora figure itself in hundredths. Example:
                    // 2.5 is written as "000000000000250".
                    registro.AppendFormat("{0:000000000000000}", (boleto.JurosMora * 100));
                }
            }
            else
            {
                // With no interest, the code is fixed to 3 and the date and amount are zeros,
                // whatever CodigoJurosMora holds.
                registro.Append("3");
                registro.Append("00000000");
                registro.Append("000000000000000");
            }

            // The discount code is written as it stands. A code of zero or less takes the else
            // branch, which writes a zero date and a zero amount.
            registro.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));

            if (boleto.CodigoDesconto > 0)
            {
                // Every positive discount code uses the due date as the discount date.
                registro.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);

                // A code above 5 writes the date and a zero amount.
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        registro.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadeValor * 100));
                        break;

                    case 2:
                        registro.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadePercentual * 100));
                        break;

                    case 3:
                    case 4:
                        // A monthly percentage is turned into a daily amount. Example: value
                        // 300.00 and DescontoAntecipacao 3 give 9.00 divided by 30, which is 0.30
                        // and is written as 30.
                        registro.AppendFormat("{0:000000000000000}", ((boleto.Valor * boleto.DescontoAntecipacao / 100M / 30M).Round(2) * 100));
                        break;

                    case 5:
                        // DescontoAntecipacao is taken as an amount and divided by 30. Example:
                        // 6.00 gives 0.20, written as 20.
                        registro.AppendFormat("{0:000000000000000}", ((boleto.DescontoAntecipacao / 30M).Round(2) * 100));
                        break;

                    default:
                        registro.Append("000000000000000");
                        break;
                }
            }
            else
            {
                registro.Append("00000000");
                registro.Append("000000000000000");
            }

            registro.Append("000000000000000");

            // Rounds the rebate to cents before scaling, so 12.345 becomes 12.35 and is written as
            // 1235.
            registro.AppendFormat("{0:000000000000000}", (boleto.ValorAbatimento.Round(2) * 100));
            // NumeroDocumento appears a second time here, in a 25-character field.
            registro.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));

            // This default is also stored on the boleto, and it only matters when Protesto is
            // true.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;

            if (boleto.Protesto)
            {
                registro.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                // The day count uses a two-digit format, which pads but does not cut off, so a
                // value above 99 prints all of its digits.
                registro.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                // Without protest, the code is fixed to 3 and the day count to zero, whatever
                // CodigoProtesto holds.
                registro.Append("3");
                registro.Append("00");
            }

            registro.Append("0");
            registro.Append("000");
            registro.Append("09");
            registro.Append("0000000000");
            registro.Append(" ");
            
            return registro.ToString();
        }

        /// <summary>
        /// Q segment with the payer's data and an optional guarantor. It takes the next number from
        /// the shared counter.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder registro = new StringBuilder();

            sequencial += 1;

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("0001");
            registro.Append("3");
            registro.AppendFormat("{0:00000}", sequencial);
            registro.Append("Q");
            registro.Append(" ");
            registro.Append("01");
            // Same rule as the issuer: eleven characters or fewer give "1", and anything else,
            // including null, gives "2".
            registro.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            registro.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            // The payer name keeps its original case, while the address, district, city and
            // guarantor name are converted to upper case.
            registro.Append(FuncoesHelper.FormataCampo(_remessaBoleto.RemoverAcentosArquivo ? boleto.Cli_NomeRazaoSocial.RemoveAcentos() : boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            // Street, number and complement are joined with spaces and then trimmed. Example: "RUA
            // A", "10" and an empty complement give "RUA A 10".
            registro.Append(FuncoesHelper.FormataCampo(_remessaBoleto.RemoverAcentosArquivo ? (boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim().RemoveAcentos() : (boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            registro.Append(FuncoesHelper.FormataCampo(_remessaBoleto.RemoverAcentosArquivo ? boleto.Cli_Bairro.RemoveAcentos() : boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            // SomenteNumeros removes the punctuation from the CEP before the value is fitted into
            // eight characters.
            registro.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(_remessaBoleto.RemoverAcentosArquivo ? boleto.Cli_Cidade.RemoveAcentos() : boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            registro.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            // The guarantor block is filled only when a guarantor name is present. Otherwise it
            // gets type "0", zeros and blanks, and the guarantor document is ignored.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                registro.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                registro.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                registro.Append(FuncoesHelper.FormataCampo(_remessaBoleto.RemoverAcentosArquivo ? boleto.Aval_NomeRazaoSocial.RemoveAcentos() : boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            }
            else
            {
                registro.Append("0");
                registro.Append("000000000000000");
                registro.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }

            registro.Append("000");
            registro.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return registro.ToString();
        }

        /// <summary>
        /// R segment carrying the fine. GerarDetalhe calls it only when Multa is above zero, and it
        /// takes the next counter value.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder registro = new StringBuilder();

            sequencial += 1;

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("0001");
            registro.Append("3");
            registro.AppendFormat("{0:00000}", sequencial);
            registro.Append("R");
            registro.Append(" ");
            registro.Append("01");
            registro.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            registro.Append("2");
            // The fine date is the due date.
            registro.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Multa is written in hundredths. Example: 2.00 becomes 200.
            registro.AppendFormat("{0:000000000000000}", (boleto.Multa * 100));
            registro.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));
            registro.Append(" ");
            registro.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            registro.Append("  ");
            registro.Append("0");
            registro.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            return registro.ToString();
        }

        /// <summary>
        /// Lot trailer. Its only changing field is the record count.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder registro = new StringBuilder();

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("0001");
            registro.Append("5");
            registro.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // The lot holds its header, the detail records and its trailer, so the count is the
            // counter plus two. Example: 4 segments give 000006.
            registro.AppendFormat("{0:000000}", sequencial + 2);
            registro.Append("000000");
            registro.Append("00000000000000000");
            registro.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));

            return registro.ToString();
        }

        /// <summary>
        /// File trailer. It declares a single lot and the total number of lines in the file.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder registro = new StringBuilder();

            registro.AppendFormat("{0:000}", boleto.NumeroBanco);
            registro.Append("9999");
            registro.Append("9");
            registro.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            registro.Append("000001");
            // The counter plus four adds the file header, the lot header, the lot trailer and this
            // trailer. Example: 4 segments give 000008.
            registro.AppendFormat("{0:000000}", sequencial + 4);
            registro.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            registro.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return registro.ToString();
        }
    }
}
