/*
 * Builds an HSBC CNAB 240 remittance file from an MV_RemessaBoleto. Gerar picks the file name and
 * extension from TipoArquivo, then GerarRemessa writes one line each for the file header, a single
 * batch header, the detail segments of every boleto, the batch trailer and the file trailer. A
 * counter named sequencial is passed by ref through the segment builders, so each detail record
 * gets the next number. The trailers derive their record counts from its final value. Header,
 * batch and trailer fields come from the first boleto in the list, and the finished text can
 * optionally be written to disk.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.HSBC.Layouts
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
        /// Supplies the boletos, file type, sequence numbers and the disk-write flag; set once by
        /// the constructor and read by every builder.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            this._remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();
            try
            {
                // The first boleto supplies bank, agency, account and issuer data for the name,
                // headers and trailers. An empty Boletos list leaves it null, so the first member
                // access throws and surfaces as the wrapped exception below.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                // Any TipoArquivo other than these two cases leaves Nome and Extensao unset,
                // though the content is still generated.
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name joins Carteira, the MesArquivo() value and today's two-digit
                        // day, so on the 5th it ends in 05.CRM.
                        arquivo.Nome = string.Format("{0}{1}{2:dd}.CRM", boleto.Carteira, FuncoesHelper.MesArquivo(), DateTime.Now);
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        // The bank nomenclature number is zero-padded to three digits (7 becomes
                        // 007), followed by the account, today's date as ddMMyy and
                        // SequencialCobrancaFinnet.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);
                // Only when GravarArquivo is set is the content written out; the value returned by
                // the disk write is kept in Diretorio.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (System.Exception ex)
            {
                // Any failure is rethrown as a plain Exception that carries the same message, with
                // the original as the inner exception.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sbRemessa = new StringBuilder();
            // Counts detail segments only; GerarDetalhe advances it by ref and both trailers read
            // its final value.
            Int32 sequencial = 0;

            sbRemessa.AppendLine(GerarHeader(boleto));
            sbRemessa.AppendLine(GerarHeaderLote(boleto));
            // Append rather than AppendLine, because every segment line from GerarDetalhe already
            // ends with a line break. This call must precede the trailers, since they depend on
            // the count it produces.
            sbRemessa.Append(GerarDetalhe(ref sequencial));
            // Example: three boletos, one of them with Multa > 0, give 3×P + 3×Q + 1×R = 7, so the
            // batch trailer reports 9 and the file trailer 11.
            sbRemessa.AppendLine(GerarTrailerLote(boleto, sequencial));
            sbRemessa.AppendLine(GerarTrailer(boleto, sequencial));

            return sbRemessa.ToString();
        }

        /// <summary>
        /// File header record (batch 0000, record type 0) with the bank, issuer document, agency
        /// and account, company name, generation date and time, and file sequence number.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder sbHeader = new StringBuilder();
            sbHeader.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbHeader.Append("0000");
            sbHeader.Append("0");
            sbHeader.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // Writes 1 when the document has up to 11 characters and 2 otherwise; a null Emi_CNPJ
            // makes the lifted comparison false, which also gives 2.
            sbHeader.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            sbHeader.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            sbHeader.Append("COBCNAB" + FuncoesHelper.FormataCampo(boleto.Agencia + boleto.Conta, 13, "0", AlinhametoValor.Direita));
            sbHeader.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sbHeader.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sbHeader.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sbHeader.Append("0"); // Digito verificador da conta
            sbHeader.Append("0"); // Digito verificador da Ag/Conta
            sbHeader.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            sbHeader.Append(FuncoesHelper.FormataCampo("BANCO HSBC", 30, " ", AlinhametoValor.Esquerda));
            sbHeader.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            sbHeader.Append("1"); //Codigo de remessa
            sbHeader.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sbHeader.AppendFormat("{0:HHmmss}", DateTime.Now);
            // The file sequence number takes six digits here but eight in the batch header.
            sbHeader.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            sbHeader.Append("010");
            sbHeader.Append("01600");//Densidade de gravação
            sbHeader.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));
            return sbHeader.ToString();

        }

        /// <summary>
        /// Batch header for batch 0001 (record type 1, operation R). It repeats the issuer and
        /// account data, with the document widened to 15 positions.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder sbHeaderLote = new StringBuilder();
            sbHeaderLote.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbHeaderLote.Append("0001");
            sbHeaderLote.Append("1");
            sbHeaderLote.Append("R");
            sbHeaderLote.Append("01");
            sbHeaderLote.Append("00");
            sbHeaderLote.Append("010");
            sbHeaderLote.Append(" ");
            sbHeaderLote.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            sbHeaderLote.Append("COB    " + FuncoesHelper.FormataCampo(boleto.Agencia + boleto.Conta, 13, "0", AlinhametoValor.Direita));
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sbHeaderLote.Append("0");
            sbHeaderLote.Append("0");
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));
            sbHeaderLote.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            sbHeaderLote.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sbHeaderLote.Append("00000000");
            sbHeaderLote.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));
            return sbHeaderLote.ToString();

        }

        /// <summary>
        /// For each boleto, writes segment P and then Q, plus segment R only when Multa is
        /// positive, each on its own line. Every segment raises sequencial by one.
        /// </summary>
        private string GerarDetalhe(ref Int32 sequencial)
        {
            StringBuilder sbDetalhe = new StringBuilder();
            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                sbDetalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                sbDetalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                if (boleto.Multa > 0)
                    sbDetalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }
            return sbDetalhe.ToString();
        }

        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref Int32 sequencial)
        {
            StringBuilder sbDetalheP = new StringBuilder();

            // Incrementing before formatting makes the first segment number 00001.
            sequencial++;

            sbDetalheP.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbDetalheP.Append("0001");
            sbDetalheP.Append("3");
            sbDetalheP.AppendFormat("{0:00000}", sequencial);
            sbDetalheP.Append("P");
            sbDetalheP.Append(" ");
            sbDetalheP.Append("01");
            sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sbDetalheP.Append("0");
            sbDetalheP.Append("0");
            sbDetalheP.Append((FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda)));
            // A CodigoCarteira of zero or less falls back to "1".
            sbDetalheP.Append((boleto.CodigoCarteira > 0 ? boleto.CodigoCarteira.ToString() : "1"));
            // Registro true writes 1, otherwise 2.
            if (boleto.Registro)
                sbDetalheP.Append("1");
            else
                sbDetalheP.Append("2");
            sbDetalheP.Append("1");
            // Cedente writes 22 and Banco writes 91.
            switch (boleto.Emitente)
            {
                case Jalritor.Boleto.Cobranca.UtilBoleto.Emitente.Cedente:
                    sbDetalheP.Append("2");
                    sbDetalheP.Append("2");
                    break;
                case Jalritor.Boleto.Cobranca.UtilBoleto.Emitente.Banco:
                    sbDetalheP.Append("9");
                    sbDetalheP.Append("1");
                    break;
            }
            sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            sbDetalheP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Amounts are scaled by 100 into 15 digits, e.g. 12.34 becomes 000000000001234.
            sbDetalheP.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            sbDetalheP.Append("00000");
            sbDetalheP.Append(" ");
            sbDetalheP.Append("02");
            // Sets the default on the caller's boleto object itself, so the change persists after
            // generation.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            sbDetalheP.Append(boleto.Aceite);
            sbDetalheP.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            // This default matters only when JurosMora is positive; otherwise code 3 and zeroed
            // date and amount are written directly.
            if (boleto.CodigoJurosMora == 0) boleto.CodigoJurosMora = 3; //Isento
            if (boleto.JurosMora > 0)
            {
                sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                sbDetalheP.Append("00000000");
                sbDetalheP.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
            }
            else
            {
                sbDetalheP.Append("3");
                sbDetalheP.Append("00000000");
                sbDetalheP.Append("000000000000000");
            }
            // The discount code is always written. Code 0 is followed by a zeroed date and amount,
            // while other codes use the due date and a per-code amount.
            sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            if (boleto.CodigoDesconto > 0)
            {
                sbDetalheP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        sbDetalheP.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        sbDetalheP.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                    case 4:
                        // Daily anticipation discount: Valor 300 and DescontoAntecipacao 3 give
                        // 300×3/100 = 9, and 9/30 = 0.30, which is written as 000000000000030.
                        sbDetalheP.AppendFormat("{0:000000000000000}", ConversorHelper.Round((boleto.Valor * boleto.DescontoAntecipacao / 100) / 30, 2) * 100);
                        break;
                    case 5:
                        // DescontoAntecipacao is taken as a monthly amount spread over 30 days: 6
                        // gives 0.20, which is written as 000000000000020.
                        sbDetalheP.AppendFormat("{0:000000000000000}", ConversorHelper.Round((boleto.DescontoAntecipacao / 30), 2) * 100);
                        break;
                }
            }
            else
            {
                sbDetalheP.Append("00000000");
                sbDetalheP.Append("000000000000000");
            }
            sbDetalheP.Append("000000000000000");
            // The abatement is scaled by 100 in the same way, and NumeroDocumento is repeated here
            // in a 25-position field.
            sbDetalheP.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
            // This also mutates the caller's boleto. Like the interest code, the value is used
            // only when Protesto is true.
            if (boleto.CodigoProtesto == 0) boleto.CodigoProtesto = 3; //Não Protesta
            if (boleto.Protesto)
            {
                // Writes the protest code followed by the two-digit day count, e.g. 5 days gives
                // 05.
                sbDetalheP.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                sbDetalheP.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                // Without Protesto, code 3 and 00 days are written whatever CodigoProtesto holds.
                sbDetalheP.Append("3");
                sbDetalheP.Append("00");
            }
            sbDetalheP.Append("0");
            sbDetalheP.Append("000");
            sbDetalheP.Append("09");
            sbDetalheP.Append("0000000000");
            sbDetalheP.Append(" ");

            return sbDetalheP.ToString();

        }

        /// <summary>
        /// Segment Q holds the payer's document, name and address, plus the guarantor when one is
        /// named.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref Int32 sequencial)
        {
            StringBuilder sbDetalheQ = new StringBuilder();

            sequencial++;

            sbDetalheQ.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbDetalheQ.Append("0001");
            sbDetalheQ.Append("3");
            sbDetalheQ.AppendFormat("{0:00000}", sequencial);
            sbDetalheQ.Append("Q");
            sbDetalheQ.Append(" ");
            sbDetalheQ.Append("01");
            // Uses the same 11-character rule as the header, so a null Cli_CPFCNPJ yields 2.
            sbDetalheQ.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with spaces and then trimmed, so "RUA A",
            // "10" and an empty complement give "RUA A 10".
            sbDetalheQ.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 38, " ", AlinhametoValor.Esquerda).ToUpper());
            sbDetalheQ.Append("  ");
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, " ", AlinhametoValor.Esquerda));
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // A blank Aval_NomeRazaoSocial switches to a zero type, zero document and a blank
            // name.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                sbDetalheQ.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                sbDetalheQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            }
            else
            {
                sbDetalheQ.Append("0");
                sbDetalheQ.Append("000000000000000");
                sbDetalheQ.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }
            sbDetalheQ.Append("000");
            sbDetalheQ.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return sbDetalheQ.ToString();

        }

        /// <summary>
        /// Written only for boletos with Multa &gt; 0. After 48 zeros it sets fine code 2, the due
        /// date as the fine date and the fine scaled by 100.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref Int32 sequencial)
        {
            StringBuilder sbDetalheR = new StringBuilder();

            sequencial++;
            sbDetalheR.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbDetalheR.Append("0001");
            sbDetalheR.Append("3");
            sbDetalheR.AppendFormat("{0:00000}", sequencial);
            sbDetalheR.Append("R");
            sbDetalheR.Append(" ");
            sbDetalheR.Append("01");
            sbDetalheR.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            sbDetalheR.Append("2");
            sbDetalheR.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            sbDetalheR.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            sbDetalheR.Append(FuncoesHelper.FormataCampo(" ", 151, " ", AlinhametoValor.Esquerda));

            return sbDetalheR.ToString();

        }

        /// <summary>
        /// Batch trailer (record type 5). Its record count adds the batch header and this trailer
        /// to the detail count; every total field is zero-filled.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, Int32 sequencial)
        {
            StringBuilder sbTrailerLote = new StringBuilder();
            sbTrailerLote.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbTrailerLote.Append("0001");
            sbTrailerLote.Append("5");
            sbTrailerLote.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // For 7 detail segments the count is 7 + 2 = 9, written as 000009.
            sbTrailerLote.AppendFormat("{0:000000}", sequencial + 2);
            sbTrailerLote.Append("000000");
            sbTrailerLote.Append("00000000000000000");
            sbTrailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            sbTrailerLote.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));
            return sbTrailerLote.ToString();

        }

        /// <summary>
        /// File trailer (batch 9999, record type 9) with a batch count of 000001, matching the
        /// single batch written.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, Int32 sequencial)
        {
            StringBuilder sbTrailer = new StringBuilder();
            sbTrailer.AppendFormat("{0:000}", boleto.NumeroBanco);
            sbTrailer.Append("9999");
            sbTrailer.Append("9");
            sbTrailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            sbTrailer.Append("000001");
            // Adds the file header, batch header, batch trailer and this trailer, so 7 detail
            // segments give 000011.
            sbTrailer.AppendFormat("{0:000000}", sequencial + 4);
            sbTrailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sbTrailer.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));
            return sbTrailer.ToString();
        }
    }
}
