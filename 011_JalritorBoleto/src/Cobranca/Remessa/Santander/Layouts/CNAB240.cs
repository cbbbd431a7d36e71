/*
 * Builds a Santander CNAB 240 remittance file from a batch of slips. Gerar picks the file name
 * from the batch's TipoArquivo, gets the text from GerarRemessa and can write it to disk.
 * GerarRemessa writes the file header, one lot header, three detail segments (P, Q, R) for each
 * slip, the lot trailer and the file trailer, in that order. One counter is passed by ref through
 * the segment builders to number the detail records, and both trailers take their record counts
 * from its final value. Header, lot and trailer fields come from the first slip, while the details
 * loop over every slip.
 */
using Evvavex.Util;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Santander.Layouts
{
    /// <summary>
    /// Holds one batch; each Gerar call rebuilds the whole file from it, so calling it twice gives
    /// two independent results.
    /// </summary>
    class CNAB240
    {
        /// <summary>
        /// Batch given to the constructor; every builder reads the slip list, sequence numbers and
        /// file settings from it.
        /// </summary>
        private Jalritor.Boleto.Cobranca.Entidades.MV_RemessaBoleto _remessaBoleto;
        internal CNAB240(Jalritor.Boleto.Cobranca.Entidades.MV_RemessaBoleto remessaBoleto)
        {
            this._remessaBoleto = remessaBoleto;
        }
        /// <summary>
        /// Returns the name, the content and, when GravarArquivo is set, the directory returned by
        /// GravarArquivoDisco. The batch must hold at least one slip, because the name and every
        /// header and trailer field are read from the first one. Any exception is rethrown as a
        /// plain Exception with the same message and the original as its inner exception.
        /// </summary>
        internal Boleto.Entidades.MV_Arquivo Gerar()
        {
            var arquivo = new Boleto.Entidades.MV_Arquivo();
            try
            {
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (this._remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Sistema name is the MesArquivo() text, the two-digit day of the month,
                        // then SequenciaArquivo padded to four digits. For example, day 7 and
                        // sequence 12 give the month part followed by 070012.CRM.
                        arquivo.Nome = string.Format("{0}{1:dd}{2:0000}.CRM", UtilBoleto.FuncoesHelper.MesArquivo(), DateTime.Now, this._remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        // Finnet name: the bank number padded to three digits (33 becomes 033), a
                        // dot, then the account nomenclature, today's date as ddMMyy and the
                        // Finnet sequence joined with no separator.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, this._remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    // Other file types leave Nome and Extensao unset but still get content.
                    default:
                        break;
                }
                arquivo.Conteudo = GerarRemessa(boleto);
                // The disk write runs only after the whole content is built, so an exception in
                // any builder means nothing is written.
                if (this._remessaBoleto.GravarArquivo) arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }
        /// <summary>
        /// Puts the records together in the fixed CNAB 240 order. The lot trailer and file trailer
        /// must come after the details, because their counts depend on the value the details leave
        /// in sequencial.
        /// </summary>
        private string GerarRemessa(Entidades.MV_Boleto boleto)
        {
            var texto = new StringBuilder();
            // Counts detail records only. With two slips the details raise it to 6, and the
            // trailers add their own fixed offsets.
            var sequencial = 0;
            texto.AppendLine(this.GerarHeader(boleto));
            texto.AppendLine(this.GerarHeaderLote(boleto));
            // Uses Append, not AppendLine, because GerarDetalhe already ends each segment with a
            // line break. AppendLine here would add a blank line before the lot trailer.
            texto.Append(this.GerarDetalhe(ref sequencial));
            texto.AppendLine(this.GerarTrailerLote(boleto, sequencial));
            texto.AppendLine(this.GerarTrailer(boleto, sequencial));
            return texto.ToString();
        }
        #region Header
        /// <summary>
        /// Builds the file header record. Its widths add up to 240 characters
        /// (3+4+1+8+1+15+15+25+30+30+10+1+8+6+6+3+74), as long as each FormataCampo call returns
        /// exactly its stated width.
        /// </summary>
        private string GerarHeader(Entidades.MV_Boleto boleto)
        {
            var texto = new StringBuilder();
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("0000");
            texto.Append("0");
            texto.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));
            // A null CNPJ makes the lifted comparison false, so it is typed 2, the same as any
            // value longer than 11 characters.
            texto.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            texto.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            // Agency and cedente code are parsed to integers and rebuilt as four digits, 000 and
            // eight digits. For example, agency 1234 and code 5678 give 123400000005678, which
            // fills the 15-character field exactly.
            texto.Append(FuncoesHelper.FormataCampo(string.Format("{0:0000}000{1:00000000}", ConversorHelper.Int(boleto.Agencia.SomenteNumeros()), ConversorHelper.Int(boleto.CodigoCedente.SomenteNumeros())), 15, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Direita));
            // The name is fitted to 30 characters and then uppercased.
            texto.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo("BANCO SANTANDER", 30, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            texto.Append("1");
            texto.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            texto.Append("      ");
            // The same SequenciaArquivo used in the Sistema file name, padded here to six digits.
            texto.AppendFormat("{0:000000}", this._remessaBoleto.SequenciaArquivo);
            texto.Append("040");
            texto.Append(FuncoesHelper.FormataCampo(" ", 74, " ", AlinhametoValor.Direita));
            return texto.ToString();
        }
        /// <summary>
        /// Builds the header of lot 0001, the only lot in the file. Widths add up to 240
        /// (3+4+1+1+2+2+3+1+1+15+20+15+5+30+40+40+8+8+41). The CNPJ type and the agency/cedente
        /// block follow the same rules as the file header.
        /// </summary>
        private string GerarHeaderLote(Entidades.MV_Boleto boleto)
        {
            var texto = new StringBuilder();
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("0001");
            texto.Append("1");
            texto.Append("R");
            texto.Append("01");
            texto.Append("  ");
            texto.Append("030");
            texto.Append(" ");
            texto.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            texto.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(string.Format("{0:0000}000{1:00000000}", ConversorHelper.Int(boleto.Agencia.SomenteNumeros()), ConversorHelper.Int(boleto.CodigoCedente.SomenteNumeros())), 15, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 5, " ", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            // Both message lines come from the first slip only, so they apply to the whole lot.
            texto.Append(FuncoesHelper.FormataCampo(boleto.Mensagem, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo(boleto.Mensagem2, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo(boleto.NumeroRemessaRetorno, 8, "0", AlinhametoValor.Direita).ToUpper());
            // DateTime.MinValue stands for "not set" here, and today's date is written in its
            // place.
            if (boleto.DataGravacaoRemessaRetorno == DateTime.MinValue) texto.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            else texto.AppendFormat("{0:ddMMyyyy}", boleto.DataGravacaoRemessaRetorno);
            texto.Append(FuncoesHelper.FormataCampo(" ", 41, " ", AlinhametoValor.Direita));
            return texto.ToString();
        }
        #endregion
        #region Detalhe
        /// <summary>
        /// Writes segments P, Q and R for each slip in that order; each one raises sequencial by
        /// one. With n slips the counter ends at 3n, and an empty list returns an empty string with
        /// the counter left at 0.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            var texto = new StringBuilder();
            foreach (Entidades.MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                texto.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                texto.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));
                texto.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }
            return texto.ToString();
        }
        /// <summary>
        /// Builds segment P with the slip's bank data, due date, amount, interest, discount, rebate
        /// and protest fields. The counter is raised before it is written, so the first P record in
        /// a file is 00001. This method also changes Aceite and CodigoJurosMora on the slip itself.
        /// </summary>
        private string GerarDetalheSegmentoP(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("0001");
            texto.Append("3");
            texto.AppendFormat("{0:00000}", sequencial);
            texto.Append("P");
            texto.Append(" ");
            texto.Append("01");
            texto.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Direita));
            // Account number and digit are written twice, in two back-to-back 9+1 fields.
            texto.Append(FuncoesHelper.FormataCampo(boleto.Conta, 9, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Conta, 9, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
            texto.Append("  ");
            texto.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 13, " ", AlinhametoValor.Esquerda));
            texto.Append("5");
            texto.Append("1");
            texto.Append("1");
            texto.Append(" ");
            texto.Append(" ");
            texto.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            texto.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Amount in cents padded to 15 digits; Valor 123.45 becomes 000000000012345.
            texto.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            texto.Append("0000");
            texto.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            texto.Append(" ");
            texto.Append("02");
            // A blank Aceite is replaced with N on the slip object, so the caller sees the new
            // value after generation.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            texto.Append(boleto.Aceite);
            texto.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            // A zero interest code is stored back on the slip as 3 before the branch below, even
            // when JurosMora is zero.
            if (boleto.CodigoJurosMora == 0) boleto.CodigoJurosMora = 3;
            // Only a positive JurosMora writes the code, the due date as the start date and an
            // amount. Otherwise the three fields are code 3, a zero date and a zero amount,
            // whatever CodigoJurosMora holds.
            if (boleto.JurosMora > 0)
            {
                texto.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                texto.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                if (boleto.CodigoJurosMora == 1)
                {
                    // Code 1 converts a monthly percentage into a daily amount without modifying
                    // the slip. For example, Valor 1000 and 3% gives 1000*3/100/30 = 1.00,
                    // written as 000000000000100.
                    var jurosDiario = ConversorHelper.Round(((boleto.Valor * boleto.JurosMora) / 100) / 30, 2);
                    texto.AppendFormat("{0:000000000000000}", jurosDiario * 100);
                }
                else
                {
                    // Any code other than 1 scales JurosMora by 100000; for example, 2 becomes
                    // 000000000200000.
                    texto.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100000);
                }
            }
            else
            {
                texto.Append("3");
                texto.Append("00000000");
                texto.Append("000000000000000");
            }
            // The discount code is written first as one character. Code 0 is followed by a zero
            // date and a zero amount.
            texto.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            if (boleto.CodigoDesconto > 0)
            {
                texto.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        texto.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        texto.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                    case 4:
                        // Codes 3 and 4 turn a percentage into a daily amount. For example, Valor
                        // 900 and DescontoAntecipacao 3 give 900*3/100/30 = 0.90, written as
                        // 000000000000090.
                        texto.AppendFormat("{0:000000000000000}", ConversorHelper.Round(((boleto.Valor * boleto.DescontoAntecipacao) / 100) / 30, 2) * 100);
                        break;
                    case 5:
                        // Code 5 divides DescontoAntecipacao by 30 with no reference to Valor; 15
                        // gives 0.50, written as 000000000000050.
                        texto.AppendFormat("{0:000000000000000}", ConversorHelper.Round((boleto.DescontoAntecipacao / 30), 2) * 100);
                        break;
                    default:
                        break;
                }
            }
            else
            {
                texto.Append("00000000");
                texto.Append("000000000000000");
            }
            texto.Append("000000000000000");
            // Rebate in cents, scaled the same way as Valor.
            texto.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            texto.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
            // When Protesto is true, CodigoProtesto and a two-digit NumeroDiasProtesto are
            // written; when false, both fields are zeros.
            if (boleto.Protesto)
            {
                texto.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                texto.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                texto.Append("0");
                texto.Append("00");
            }
            texto.Append("3");
            texto.Append("0");
            texto.Append("00");
            texto.Append("00");
            texto.Append("           ");
            return texto.ToString();
        }
        /// <summary>
        /// Builds segment Q with payer and guarantor data, using the next counter value.
        /// </summary>
        private string GerarDetalheSegmentoQ(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("0001");
            texto.Append("3");
            texto.AppendFormat("{0:00000}", sequencial);
            texto.Append("Q");
            texto.Append(" ");
            texto.Append("01");
            // Same null-or-length rule as the issuer: 11 characters or fewer is type 1; null or
            // longer is type 2.
            texto.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with spaces and trimmed. "Rua A", "10" and
            // an empty complement give "Rua A 10", but an empty number in the middle leaves a
            // double space inside.
            texto.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // Only the guarantor's name decides this branch. A name with a null document still
            // writes type 2 and the formatted document.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                texto.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                texto.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                texto.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            }
            else
            {
                // With no guarantor, the type, document and name fields are filled with zeros and
                // blanks so the record width does not change.
                texto.Append("0");
                texto.Append("000000000000000");
                texto.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }
            texto.Append("000");
            texto.Append("000");
            texto.Append("000");
            texto.Append("000");
            texto.Append(FuncoesHelper.FormataCampo(" ", 19, " ", AlinhametoValor.Direita));
            return texto.ToString();
        }
        /// <summary>
        /// Builds segment R with the fine: code 2, the due date as the fine date and Multa in
        /// cents, plus MensagemBanco in a 40-character field.
        /// </summary>
        private string GerarDetalheSegmentoR(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("0001");
            texto.Append("3");
            texto.AppendFormat("{0:00000}", sequencial);
            texto.Append("R");
            texto.Append(" ");
            texto.Append("01");
            texto.Append(FuncoesHelper.FormataCampo("0", 24, "0", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 24, " ", AlinhametoValor.Esquerda));
            texto.Append("2");
            texto.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            texto.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            texto.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.MensagemBanco, 40, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 61, " ", AlinhametoValor.Esquerda));
            return texto.ToString();
        }
        #endregion
        #region Trailler
        /// <summary>
        /// The lot trailer record count is sequencial + 2, which adds the lot header and this
        /// trailer. Two slips give 6 + 2 = 8. Widths total 240 (3+4+1+9+6+217).
        /// </summary>
        private string GerarTrailerLote(Entidades.MV_Boleto boleto, int sequencial)
        {
            var texto = new StringBuilder();
            var totalBoleto = ConversorHelper.Round(_remessaBoleto.Boletos.Sum(x => x.Valor), 2);
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("0001");
            texto.Append("5");
            texto.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            texto.AppendFormat("{0:000000}", sequencial + 2);
            texto.Append(FuncoesHelper.FormataCampo(" ", 217, " ", AlinhametoValor.Esquerda));
            return texto.ToString();
        }
        /// <summary>
        /// The file trailer writes one lot (000001) and a record count of sequencial + 4, which
        /// adds the file header, lot header, lot trailer and this trailer. Two slips give 10.
        /// Widths total 240.
        /// </summary>
        private string GerarTrailer(Entidades.MV_Boleto boleto, int sequencial)
        {
            var texto = new StringBuilder();
            texto.AppendFormat("{0:000}", boleto.NumeroBanco);
            texto.Append("9999");
            texto.Append("9");
            texto.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            texto.Append("000001");
            texto.AppendFormat("{0:000000}", (sequencial + 4));
            texto.Append(FuncoesHelper.FormataCampo(" ", 211, " ", AlinhametoValor.Esquerda));
            return texto.ToString();
        }
        #endregion
    }
}
