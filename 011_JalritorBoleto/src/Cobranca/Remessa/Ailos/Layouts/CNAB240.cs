/*
 * Builds the Ailos CNAB 240 remittance file from an MV_RemessaBoleto. Gerar picks the file name
 * from TipoArquivo. GerarRemessa then writes these records in order: the file header, one batch
 * header, the detail segments for the boletos, the batch trailer and the file trailer. The header
 * and trailer records take their fields from the first boleto in the list, while the detail loop
 * covers each boleto. One counter, passed by reference through the segment writers, numbers the
 * detail records and supplies the record counts in both trailers.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Ailos.Layouts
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
        /// Holds the request passed to the constructor; every generator method reads from it.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        // *** Construtores ***
        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        // *** Métodos
        internal MV_Arquivo Gerar()
        {
            // If TipoArquivo matches neither case, Nome and Extensao stay unset, but Conteudo is
            // still built.
            var ret = new MV_Arquivo();

            try
            {
                // When Boletos is empty this is null, and the first member access throws; the
                // catch below then rewraps that exception.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case (TipoArquivo.Sistema):
                        // The name is the first five characters of CodigoCedente, then the month
                        // code from MesArquivo, then today's two-digit day. For example, code
                        // "12345678" on the 7th gives "12345", the month code, then "07.REM".
                        ret.Nome = string.Format("{0}{1}{2:dd}.REM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), FuncoesHelper.MesArquivo(), DateTime.Now);
                        ret.Extensao = Extencion.REM;
                        break;
                    case (TipoArquivo.Finnet):
                        // The 000 format zero-pads a numeric bank number (85 becomes "085"). It is
                        // followed by the account nomenclature, today's date as ddMMyy, the Finnet
                        // sequence and ".REM".
                        ret.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        ret.Extensao = Extencion.REM;
                        break;
                }
                // The content comes from the same first boleto used for the name; GerarRemessa
                // reads the full list itself.
                ret.Conteudo = GerarRemessa(boleto);

                // The content is written to disk only when GravarArquivo is set, and Diretorio
                // then receives the helper's result; otherwise Diretorio stays unset.
                if (_remessaBoleto.GravarArquivo)
                    ret.Diretorio = FuncoesHelper.GravarArquivoDisco(ret.Conteudo, ret.Nome, ret.Extensao);
            }
            catch (Exception ex)
            {
                // Any failure comes out as a plain Exception with the same message, and the
                // original exception is kept as InnerException.
                throw new Exception(ex.Message, ex);
            }
            return ret;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            var sb = new StringBuilder();
            // Counts only the detail records; each trailer adds the header and trailer records on
            // top of this count.
            var sequencial = 0;

            sb.AppendLine(GerarHeader(boleto));
            sb.AppendLine(GerarHeaderLote(boleto));
            // Uses Append because every segment from GerarDetalhe already ends with its own line
            // break.
            sb.Append(GerarDetalhe(ref sequencial));
            sb.AppendLine(GerarTrailerLote(boleto, sequencial));
            // The file trailer gets the final count after all segments have been numbered.
            sb.AppendLine(GerarTrailer(boleto, sequencial));

            return sb.ToString();
        }
        private string GerarHeader(MV_Boleto boleto)
        {
            var sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0000");
            sb.Append("0");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // Inscription type is 1 when the CNPJ has at most 11 characters and 2 otherwise. A
            // null Emi_CNPJ makes the lifted comparison false, so it writes 2.
            sb.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            // The issuer document is 14 wide here, but 15 wide in the batch header.
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(" ");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("Ailos", 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            sb.Append("1");
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sb.AppendFormat("{0:HHmmss}", DateTime.Now);
            // The file sequence is padded to six digits, so 42 becomes "000042".
            sb.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            sb.Append("087");
            sb.Append("00000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return sb.ToString();
        }
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            var sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            // Batch number 0001 matches the batch number written in every detail segment and in
            // the batch trailer.
            sb.Append("0001");
            sb.Append("1");
            sb.Append("R");
            sb.Append("01");
            sb.Append("  ");
            sb.Append("045");
            sb.Append(" ");
            sb.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            // The same issuer document, padded to 15 here.
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(" ");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));
            // The same SequenciaArquivo is repeated here with eight digits.
            sb.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sb.Append("00000000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));
            return sb.ToString();
        }
        /// <summary>
        /// Writes segments P and Q for each boleto, and segment R only when Multa is above zero.
        /// For example, two boletos where only the second has a fine give segments numbered 1 to 5,
        /// and sequencial ends at 5.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            var sb = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                sb.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                if (boleto.Multa > 0)
                    sb.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }
            return sb.ToString();
        }
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
            // The counter is incremented before it is written, so the first segment gets 00001.
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("P");
            sb.Append(" ");
            sb.Append("01");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(" ");
            // Only the digits of NossoNumero are kept, left-aligned and padded with spaces to 20
            // characters.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.NossoNumero), 20, " ", AlinhametoValor.Esquerda));
            sb.Append("1");
            sb.Append("1");
            sb.Append("1");
            // A Cedente emitter writes 2 in both positions, and a Banco emitter writes 1 in both.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    sb.Append("2");
                    sb.Append("2");
                    break;
                case Emitente.Banco:
                    sb.Append("1");
                    sb.Append("1");
                    break;
            }
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // The amount is written in cents across 15 digits. For example, 150.75 becomes 15075,
            // written as 000000000015075.
            sb.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            sb.Append("00000");
            sb.Append(" ");
            sb.Append("02");
            // The default "N" is stored back into the boleto, so the caller sees the changed
            // Aceite.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            sb.Append(boleto.Aceite);
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);

            // The code is written as it stands, with no padding.
            sb.Append(boleto.CodigoJurosMora);
            // Interest starts the day after the due date. For code 1 the daily amount is a
            // percentage of the value: Valor 200 with JurosMora 0.5 gives 1.00, written as 100.
            // Any other code writes JurosMora in hundredths.
            if (boleto.JurosMora > 0)
            {
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
                if (boleto.CodigoJurosMora == 1)
                {
                    //1 - Valor por dia	R$	1(a)	
                    var jurosMoraValor = ConversorHelper.Round((boleto.Valor * boleto.JurosMora / 100), 2);
                    sb.AppendFormat("{0:000000000000000}", jurosMoraValor * 100);

                }
                else
                {
                    sb.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
                }
            }
            else
            {
                // Without interest, both the date and the amount are filled with zeros.
                sb.Append("00000000");
                sb.Append("000000000000000");
            }
            // The discount code is written as one character, filled with 0.
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            // The discount date is the due date itself, followed by the code's amount: the fixed
            // value (1), the percentage (2), the monthly early-payment percentage of the value as
            // a daily amount (3 and 4) or as a daily percentage (5); other codes write zeros.
            if (boleto.CodigoDesconto > 0)
            {
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        //Valor fixo até a data informada	R$	3(c)
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                    case 4:
                        // For Valor 300 and DescontoAntecipacao 3: 300 × 3 / 100 / 30 = 0.30,
                        // which is written as 30.
                        sb.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.Valor * boleto.DescontoAntecipacao / 100 / 30, 2) * 100);
                        break;
                    case 5:
                        // DescontoAntecipacao 3 gives 3 / 30 = 0.10, which is written as 10.
                        sb.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100);
                        break;
                    default:
                        sb.Append("000000000000000");
                        break;
                }
            }
            else
            {
                // Without a discount, the date and amount fields are filled with zeros.
                sb.Append("00000000");
                sb.Append("000000000000000");
            }
            // This 15-digit field is always zero.
            sb.Append("000000000000000");
            // The rebate is written in cents, with the same width and scaling as the value.
            sb.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            // NumeroDocumento appears again here, in a 25-character field.
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));

            // A zero CodigoProtesto is replaced by 3 and stored back into the boleto, even when
            // Protesto is false.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;

            if (boleto.Protesto)
            {
                // For example, code 1 with 5 days writes "105".
                sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                // Without protest, code 3 and zero days are written regardless of CodigoProtesto.
                sb.Append("3");
                sb.Append("00");
            }
            sb.Append("2");
            sb.Append("   ");
            sb.Append("09");
            sb.Append("0000000000");
            sb.Append(" ");

            return sb.ToString();
        }
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
            // Shares the counter with P and R, so Q always comes right after its P.
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("Q");
            sb.Append(" ");
            sb.Append("01");
            // The payer's inscription type follows the same rule as the issuer's: at most 11
            // characters gives 1, anything else, including null, gives 2.
            sb.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            // Accents are removed first, then the text is padded to 40 and upper-cased.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with spaces and trimmed, so a blank
            // complement leaves no trailing space. For example, "Rua A", "10" and "" give "RUA A
            // 10".
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim()), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_Bairro), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            // Only the digits of the postal code are kept, in an eight-character field filled with
            // 0.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_Cidade), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // The guarantor block is written only when a guarantor name is present; unlike the
            // payer fields, it is not upper-cased.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                sb.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                sb.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                sb.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Aval_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                // Sixteen zeros stand for the type plus the 15-digit document, and 40 spaces for
                // the name, so the segment keeps the same width.
                sb.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Direita));
                sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }
            sb.Append("000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return sb.ToString();
        }
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
            // This segment exists only for boletos with a fine, which is why the counts depend on
            // Multa.
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("R");
            sb.Append(" ");
            sb.Append("01");
            // The 48 positions before the fine are all zeros.
            sb.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            sb.Append("2");
            // The fine starts on the day after the due date, like the interest in segment P.
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
            // For example, a Multa of 10 is written as 1000.
            sb.AppendFormat("{0:000000000000000}", boleto.Multa * 100);   //Utilizar o tipo de multa 2 - com valor fixo
            sb.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));
            sb.Append(" ");
            sb.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            sb.Append("  ");
            sb.Append("0");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }

        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            var sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("5");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // For example, five detail segments give a batch count of 7.
            sb.AppendFormat("{0:000000}", sequencial + 2); //Quantidade de registros do lote 
            // All the totals in this trailer are written as zeros rather than computed from the
            // boletos.
            sb.Append("000000");
            sb.Append("00000000000000000");
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            var sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            // Batch 9999 with record type 9 marks the file trailer.
            sb.Append("9999");
            sb.Append("9");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            sb.Append("000001");  //Quantidade de lotes do arquivo
            // Adds the file header, batch header, batch trailer and file trailer to the detail
            // count; five details give 9.
            sb.AppendFormat("{0:000000}", sequencial + 4);//Quantidade de registros no arquivo
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }
    }
}
