/*
 * Builds a 240-column bank remittance file from a MV_RemessaBoleto. Gerar picks the file name from
 * TipoArquivo, has GerarRemessa assemble the text and saves it to disk only when asked. Records go
 * in a fixed order: file header, batch header, the detail segments of every boleto, batch trailer
 * and file trailer. One int, sequencial, is passed by ref through the segment builders to number
 * the detail lines, and both trailers then add fixed offsets to it for their record counts. Header
 * and file name data come from the first boleto only, and segment P writes defaults back into each
 * boleto.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Evvavex.Util;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.ABCBrasil.Layouts
{
    #region List240

    internal class CNAB240
    {
        /// <summary>
        /// Set once by the constructor and read by every builder: its Boletos list supplies the
        /// detail segments and its first item the header data.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Returns the file with Nome, Extensao and Conteudo filled, and Diretorio only when
        /// GravarArquivo is set; any failure surfaces as a new Exception carrying the original
        /// message and inner exception.
        /// </summary>
        internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
        {
            var arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();

            try
            {
                // FirstOrDefault gives null for an empty list; the name and the header then fail
                // on their first member access, so at least one boleto is required.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The Sistema name joins the first five characters of CodigoCedente, the
                        // MesArquivo text and today's day of month, then .REM.
                        arquivo.Nome = $"{TextoHelper.Substring(boleto.CodigoCedente, 0, 5)}{UtilBoleto.FuncoesHelper.MesArquivo()}{DateTime.Now:dd}.REM";
                        arquivo.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        // The bank number is padded to three digits (1 becomes 001), followed by
                        // the account, then today's ddMMyy and SequencialCobrancaFinnet run
                        // together.
                        arquivo.Nome = $"COB.{boleto.NumeroBancoNomenclaturaFinnet:000}.{boleto.ContaCedenteNomenclaturaFinnet}.{DateTime.Now:ddMMyy}{ _remessaBoleto.SequencialCobrancaFinnet}.REM";
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                // Only with GravarArquivo set does the content reach disk; Diretorio keeps
                // whatever path GravarArquivoDisco returns.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // The original exception is chained as InnerException, but callers catching a
                // specific exception type now see only Exception.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        /// <summary>
        /// sequencial starts at 0 and only the detail segments advance it, so after GerarDetalhe it
        /// equals the number of P, Q, R and Y lines written.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            int sequencial = 0;

            sb.AppendLine(GerarHeader(boleto));
            sb.AppendLine(GerarHeaderLote(boleto));
            // Append, not AppendLine, because GerarDetalhe already ends each segment with a line
            // break; another would leave an empty line before the batch trailer.
            sb.Append(GerarDetalhe(ref sequencial));
            sb.AppendLine(GerarTrailerLote(boleto, sequencial));
            // The file trailer is also followed by a line break, so the content ends with a
            // newline.
            sb.AppendLine(GerarTrailer(boleto, sequencial));

            return sb.ToString();
        }

        /// <summary>
        /// File header record. Its field widths add up to 240 columns, and its bank, CNPJ,
        /// CodigoCedente and company name come from the boleto passed in.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0000"); // 4 a 7
            sb.Append("0"); // 8
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); // 9 a 17
            // A null Emi_CNPJ gives 2, since the lifted comparison null <= 11 is false; any string
            // of 11 or fewer characters, digits or not, gives 1.
            sb.Append((boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2")); // 18
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); // 19 a 32
            // The same CodigoCedente fills both 20-column fields, zero-padded each time.
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita));  // 33 a 52
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita)); // 53 a 72
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); // 73 a 102
            sb.Append(FuncoesHelper.FormataCampo("BCO ABC BRASIL", 30, " ", AlinhametoValor.Esquerda)); // 103 a 132
            sb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); // 133 a 142
            sb.Append("1"); // 143
            // Date and time are read at build time, so two runs over the same remessa differ in
            // these columns.
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now); // 144 a 151
            sb.AppendFormat("{0:HHmmss}", DateTime.Now); // 152 a 157
            // The format gives at least six digits; a SequenciaArquivo above 999999 prints more
            // and widens the record past 240.
            sb.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo); // 158 a 163
            sb.Append("040"); // 164 a 166
            sb.Append("01600"); // 167 a 171
            // The 69 trailing blanks fill columns 172 to 240.
            sb.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));
            return sb.ToString();
        }

        /// <summary>
        /// Batch header for batch 0001, the only batch number used anywhere in the file; its widths
        /// also total 240.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0001"); // 4 a 7
            sb.Append("1"); // 8
            sb.Append("R"); // 9
            sb.Append("01"); // 10 e 11
            sb.Append("  "); // 12 e 13
            sb.Append("030"); // 14 a 16
            sb.Append(" "); // 17
            sb.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2"); // 18
            // Here the CNPJ takes 15 columns, against 14 in the file header, so the fields after
            // it sit one column further right than in that record.
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)); // 19 a 33
            // The first copy of CodigoCedente is padded with blanks and the second with zeros.
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, " ", AlinhametoValor.Direita));  // 34 a 53
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita));  // 54 a 73
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); // 74 a 103
            sb.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita)); // 104 a 183
            sb.Append("00000000"); // 184 a 191
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now); // 192 a 199
            sb.Append("00000000"); // 200 a 207
            sb.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));
            return sb.ToString();
        }

        /// <summary>
        /// Emits two to four segments per boleto, in the order P, Q, then R and Y when their
        /// conditions hold. Each builder advances sequencial before writing it, so numbers run
        /// without gaps across boletos: a boleto with Multa and NFeID takes 1 to 4, and the next
        /// one starts at 5.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                sb.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                // R is written only for a positive Multa; zero or negative values add no segment
                // and no count.
                if (boleto.Multa > 0)
                    sb.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));

                // Y is written only when NFeID holds non-blank text.
                if (!string.IsNullOrWhiteSpace(boleto.NFeID))
                    sb.AppendLine(GerarDetalheSegmentoY52(boleto, ref sequencial));
            }

            return sb.ToString();
        }

        /// <summary>
        /// Segment P carries the slip's bank data, amounts and dates, and it changes the boleto
        /// itself by defaulting Aceite and CodigoProtesto.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            // Incrementing first makes the first segment of the file 00001.
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0001"); // 4 a 7
            sb.Append("3"); // 8
            sb.AppendFormat("{0:00000}", sequencial); // 9 a 13
            sb.Append("P"); // 14
            sb.Append(" "); // 15
            sb.Append("01"); // 16 a 17
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita)); // 18 a 37
            sb.Append("5"); // 38
            sb.Append("00000"); // 39 a 43
            // Carteira is appended as is, with no padding, so it must already be four characters
            // long to keep the later columns in place.
            sb.Append(boleto.Carteira); // 44 a 47
            // Non-digits are stripped from NossoNumero before it is padded to 11 columns.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.NossoNumero), 11, "0", AlinhametoValor.Direita)); // 48 a 58
            sb.Append("1"); // 59 Cobrança Simples
            sb.Append("01");   // 60 a 61
            sb.Append("2"); // 62 Escritural

            // Each of the two Emitente values writes the same digit to both columns 63 and 64.
            switch (boleto.Emitente)
            {
                case UtilBoleto.Emitente.Cedente:
                    sb.Append("2"); // 63 Convênio emitido pela cedente
                    sb.Append("2"); // 64 Banco opera na forma de DÉBITO AUTOMÁTICO
                    break;
                case UtilBoleto.Emitente.Banco:
                    sb.Append("1"); // 63 Convênio emitido pelo banco
                    sb.Append("1"); // 64 Banco opera na emissão total (cedente NÃO recebe o boleto)
                    break;
            }

            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda)); // 65 a 79
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); // 80 a 87
            // Valor goes in cents: 150.50 becomes 15050, written as 000000000015050.
            sb.AppendFormat("{0:000000000000000}", (boleto.Valor * 100)); // 88 a 102                       
            sb.Append("00000"); // 103 a 107
            sb.Append(" "); // 108
            sb.Append("02"); // 109 a 110 - Duplicata Mercantil

            // The N default is stored back into the boleto, so the caller's object keeps it after
            // generation.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            sb.Append(boleto.Aceite); // 111

            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento); // 112 a 119
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, " ", AlinhametoValor.Esquerda)); // 120

            if (boleto.JurosMora > 0)
            {
                // The interest date is the day after DataVencimento; a zero or negative JurosMora
                // writes zeros for both the date and the amount.
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); // 121 a 128
                // Turns JurosMora from a percentage into a money amount, e.g. 200.00 at 1%
                // becomes 2.00; the slip keeps its percentage.
                var jurosMoraValor = (boleto.Valor * boleto.JurosMora / 100).Round(2);
                sb.AppendFormat("{0:000000000000000}", (jurosMoraValor * 100)); // 129 a 143
            }
            else
            {
                sb.Append("00000000"); // 121 a 128
                sb.Append("000000000000000"); // 129 a 143
            }

            // The discount code itself goes in column 144, and only a positive code fills the date
            // and amount that follow.
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita)); // 144

            if (boleto.CodigoDesconto > 0)
            {
                // The discount limit date is DataVencimento itself.
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); // 145 a 152

                switch (boleto.CodigoDesconto)
                {
                    case (int)UtilBoleto.TiposDesconto.PontualidadeValor:
                        // Each code writes its amount in the 15-digit field: the fixed value (1),
                        // the percentage (2), the monthly early-payment percentage of the value as
                        // a daily amount (3 and 4) or as a daily percentage (5); other codes write
                        // zeros.
                        sb.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadeValor * 100)); // 153 a 167
                        break;
                    case (int)UtilBoleto.TiposDesconto.PontualidadePercentual:
                        sb.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadePercentual * 100)); // 153 a 167
                        break;
                    case (int)UtilBoleto.TiposDesconto.AntecipacaoValorDiaCorrido:
                    case (int)UtilBoleto.TiposDesconto.AntecipacaoValorDiaUtil:
                        // Example: Valor 300.00 with DescontoAntecipacao 3 gives 300 × 3 / 100 /
                        // 30 = 0.30, written as 000000000000030.
                        sb.AppendFormat("{0:000000000000000}", ((boleto.Valor * boleto.DescontoAntecipacao / 100 / 30).Round(2) * 100)); // 153 a 167
                        break;
                    case (int)UtilBoleto.TiposDesconto.AntecipacaoPercentualDia:
                        // Example: DescontoAntecipacao 3 gives 3 / 30 = 0.10, written as
                        // 000000000000010; Valor plays no part here.
                        sb.AppendFormat("{0:000000000000000}", ((boleto.DescontoAntecipacao / 30).Round(2) * 100)); // 153 a 167
                        break;
                    default:
                        sb.Append("000000000000000"); // 153 a 167
                        break;
                }
            }
            else
            {
                sb.Append("00000000"); // 145 a 152
                sb.Append("000000000000000"); // 153 a 167
            }

            sb.Append("000000000000000"); // 168 a 182 - IOF é para seguradoras
            // ValorAbatimento is always written in cents, zero included.
            sb.AppendFormat("{0:000000000000000}", (boleto.ValorAbatimento * 100)); // 183 a 197
            // NumeroDocumento appears again here in 25 columns, after its 15-column copy at
            // columns 65 to 79.
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda)); // 198 a 222

            // The default of 3 is saved into the boleto before Protesto is checked, so it persists
            // even when no protest is requested.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;

            // With Protesto set, the code and a two-digit day count are written; otherwise the
            // fixed 3 and 00 are used.
            if (boleto.Protesto)
            {
                sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita)); // 223
                // A NumeroDiasProtesto above 99 prints three digits and widens the record.
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); // 224 a 225
            }
            else
            {
                sb.Append("3"); // 223
                sb.Append("00");    // 224 a 225
            }

            sb.Append("2"); // 226
            sb.Append("000"); // 227 a 229
            sb.Append("09"); // 230 a 231
            sb.Append("000000000"); // 232 a 240 - CNAB em branco

            return sb.ToString();
        }

        /// <summary>
        /// Segment Q carries the payer's identity and address; text fields are upper-cased after
        /// being fitted to size.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0001"); // 4 a 7
            sb.Append("3"); // 8
            sb.AppendFormat("{0:00000}", sequencial); // 9 a 13
            sb.Append("Q"); // 14
            sb.Append(" "); // 15
            sb.Append("01"); // 16 a 17
            // Same rule as for the issuer: a null Cli_CPFCNPJ gives 2, and 11 or fewer characters
            // give 1.
            sb.Append((boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2")); // 18
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); // 19 a 33
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); // 34 a 73
            // Street, number and complement are joined with spaces and trimmed at the ends, so
            // empty trailing parts leave no blanks; an empty middle part still leaves a double
            // space.
            sb.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); // 74 a 113
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper()); // 114 a 128
            // Only the digits of Cli_CEP are kept before the 8-column field is filled.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda)); // 129 a 136
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); // 137 a 151
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); // 152 a 153
            // No guarantor is sent: zeros for the document and blanks for the name.
            sb.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Direita)); // 154 a 169 - Pagador/Avalista
            sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita)); // 170 a 209 - Nome Pagador/Avalista
            sb.Append("000"); // 210 a 212 - Banco Correspondente
            // 28 blanks close the record at column 240.
            sb.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return sb.ToString();
        }

        /// <summary>
        /// Segment R, written only for a positive Multa, carries the Multa date and value after a
        /// block of zeros.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0001"); // 4 a 7
            sb.Append("3"); // 8
            sb.AppendFormat("{0:00000}", sequencial); // 9 a 13
            sb.Append("R"); // 14
            sb.Append(" "); // 15
            sb.Append("01"); // 16 a 17

            sb.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda)); // 18 a 65

            sb.Append("2"); // 66
            // The Multa date is the day after DataVencimento, the same day segment P uses for
            // interest.
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); // 67 a 74
            // Multa is scaled by 10000: 2 becomes 20000, written as 000000000020000.
            sb.AppendFormat("{0:000000000000000}", (boleto.Multa * 10000)); // 75 a 89
            sb.Append(FuncoesHelper.FormataCampo(" ", 141, " ", AlinhametoValor.Esquerda)); // 90 a 230
            sb.Append("0"); // 231
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); // 232 a 240

            return sb.ToString();
        }

        /// <summary>
        /// Segment Y with subtype 52, written only when NFeID is set, carries the invoice number,
        /// value, date and key.
        /// </summary>
        private string GerarDetalheSegmentoY52(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            sequencial++;

            // 1 a 13 - Igual ao segmento P
            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0001"); // 4 a 7
            sb.Append("3"); // 8
            sb.AppendFormat("{0:00000}", sequencial); // 9 a 13

            // 14 Específico
            sb.Append("Y"); // 14

            sb.Append(" "); // 15
            sb.Append("01"); // 16 a 17
            sb.Append("52"); // 18 a 19
            // NumeroNota is written as its text, padded with blanks.
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroNota.ToString(), 15, " ", AlinhametoValor.Direita)); // 20 a 34
            // ValorContabilNota is passed through ConversorHelper.Round to two places and written
            // in cents: 1234.50 becomes 000000000123450.
            sb.AppendFormat("{0:000000000000000}", (ConversorHelper.Round(boleto.ValorContabilNota, 2) * 100)); // 35 a 49
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataEmissaoNota); // 50 a 57
            // NFeID fills 44 columns with zero padding.
            sb.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, "0", AlinhametoValor.Esquerda)); // 58 a 101
            sb.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Esquerda)); // 102 a 116
            sb.Append(FuncoesHelper.FormataCampo("0", 67, "0", AlinhametoValor.Esquerda)); // 117 a 183
            sb.Append(FuncoesHelper.FormataCampo(" ", 57, " ", AlinhametoValor.Esquerda)); // 184 a 240

            return sb.ToString();
        }

        /// <summary>
        /// Receives only the detail count: 5 detail segments give a batch record count of 7, and
        /// every total field is zeros.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("0001"); // 4 a 7
            sb.Append("5"); // 8
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); // 9 a 17
            sb.AppendFormat("{0:000000}", (sequencial + 2)); // 18 a 23 + header lote + trailler lote
            sb.Append("000000"); // 24 a 29
            sb.Append("00000000000000000"); // 30 a 46
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); // 47 a 52
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda)); // 53 a 69
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); // 70 a 75
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda)); // 76 a 92
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); // 93 a 98
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda)); // 99 a 115
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda)); // 116 a 123
            sb.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda)); // 124 a 240

            return sb.ToString();
        }

        /// <summary>
        /// The file trailer declares one batch and a record count of the details plus four, so 5
        /// detail segments give 000009.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendFormat("{0:000}", boleto.NumeroBanco); // 1 a 3
            sb.Append("9999"); // 4 a 7
            sb.Append("9"); // 8
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); // 9 a 17
            sb.Append("000001"); // 18 a 23
            sb.AppendFormat("{0:000000}", (sequencial + 4)); // 24 a 29 + header arquivo + header lote + trailler lote + trailler arquivo
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); // 30 a 35
            // 205 blanks close the record at column 240.
            sb.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda)); // 36 a 240

            return sb.ToString();
        }
    }
    #endregion
}
