/*
 * Builds a Sicoob CNAB 400 remittance from an MV_RemessaBoleto. Gerar names the file from the
 * first slip and the file type. GerarRemessa writes a header record, one or two detail records per
 * slip and a trailer record, and the text may then be written to disk. One counter is passed by
 * ref from GerarRemessa through every record builder and numbers the records in order, so the
 * header is always 1 and the trailer carries the last number. Detail records also set a blank
 * Aceite to N on the slip itself.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Sicoob.Layouts
{
    using System;
    using System.Linq;
    using System.Text;

    using Entidades;
    using Jalritor.Boleto.Entidades;
    using Jalritor.Boleto.Cobranca.UtilBoleto;

    using TextoHelper = Evvavex.Util.TextoHelper;

    internal class CNAB400
    {
        #region Atributos

        /// <summary>
        /// The request every method reads: its Boletos feed the detail records, while file type,
        /// sequence, Finnet sequence and the write flag steer Gerar and the header.
        /// </summary>
        private readonly MV_RemessaBoleto _remessaBoleto;

        #endregion

        #region Construtores

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        #endregion

        #region Metodos

        /// <summary>
        /// Returns the named file with its content; any TipoArquivo other than Sistema or Finnet
        /// leaves Nome and Extensao as a new MV_Arquivo holds them. Any exception is rethrown as a
        /// new Exception with the same message and the original as inner exception.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            var remessa = new MV_Arquivo();

            try
            {
                // Name parts and header fields come from the first slip only, while the details
                // loop over all of them.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:

                        // The name is the result of TextoHelper.Substring(CodigoCedente, 0, 5),
                        // then the month code from MesArquivo, then the day of month, so a file
                        // built on the 7th ends in 07.REM.
                        remessa.Nome = string.Format("{0}{1}{2:dd}.REM",
                            TextoHelper.Substring(boleto.CodigoCedente, 0, 5),
                            FuncoesHelper.MesArquivo(),
                            DateTime.Now);

                        remessa.Extensao = Extencion.REM;

                        break;

                    case TipoArquivo.Finnet:

                        // Finnet naming is COB., the bank number in three digits, the account,
                        // today as ddMMyy and the Finnet sequence; e.g. bank 756 starts the name
                        // with COB.756.
                        remessa.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                            boleto.NumeroBancoNomenclaturaFinnet,
                            boleto.ContaCedenteNomenclaturaFinnet,
                            DateTime.Now,
                            _remessaBoleto.SequencialCobrancaFinnet);

                        remessa.Extensao = Extencion.REM;

                        break;
                }

                remessa.Conteudo = GerarRemessa(boleto);

                // When asked, the content is saved under the built name and extension, and the
                // value returned by GravarArquivoDisco is kept in Diretorio.
                if (_remessaBoleto.GravarArquivo)
                    remessa.Diretorio = FuncoesHelper.GravarArquivoDisco(remessa.Conteudo, remessa.Nome, remessa.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return remessa;
        }

        /// <summary>
        /// Header and trailer use AppendLine and the detail block already ends each record with a
        /// line break, so every record ends on its own line. The counter starts at 0 and each
        /// builder raises it before writing; e.g. two slips, one with abatement, give header 1,
        /// details 2 to 4 and trailer 5.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            var retorno = new StringBuilder();
            var sequencial = 0;

            retorno.AppendLine(GerarHeader(boleto, ref sequencial));
            retorno.Append(GerarDetalhe(ref sequencial));
            retorno.AppendLine(GerarTrailer(ref sequencial));

            return retorno.ToString();
        }

        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
            sequencial++;

            sb.Append("0");
            sb.Append("1");
            sb.Append("REMESSA");
            sb.Append("01");
            sb.Append("COBRANÇA");
            sb.Append(FuncoesHelper.FormataCampo(" ", 7, " ", AlinhametoValor.Esquerda));
            sb.Append(boleto.Agencia);
            sb.Append(boleto.DigitoAgencia);
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 9, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("756BANCOOBCED", 18, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:ddMMyy}", DateTime.Now);
            sb.AppendFormat("{0:0000000}", _remessaBoleto.SequenciaArquivo);
            sb.Append(FuncoesHelper.FormataCampo(" ", 287, " ", AlinhametoValor.Esquerda));
            // Always 000001 here, since the header is the first builder to raise the counter.
            sb.AppendFormat("{0:000000}", sequencial);

            return sb.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            var sb = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));
                // A slip with ValorAbatimento above zero gets a second record, built with
                // abatimento true, which takes the next number.
                if (boleto.ValorAbatimento > 0)
                    sb.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));
            }

            return sb.ToString();
        }

        /// <summary>
        /// Builds one detail record and raises the shared counter; with abatimento true the
        /// instruction becomes 04 and the abatement amount fills its field, otherwise the
        /// instruction is 01 and that field is zeros.
        /// </summary>
        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            var sb = new StringBuilder();
            sequencial++;

            sb.Append("1");

            // A document of up to 11 characters gives 01, a longer one 02; a null Emi_CNPJ
            // compares as false and so gives 02.
            if (boleto.Emi_CNPJ?.Length <= 11)
                sb.Append("01");
            else
                sb.Append("02");

            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            sb.Append(boleto.Agencia);
            sb.Append(boleto.DigitoAgencia);
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 8, "0", AlinhametoValor.Direita));
            sb.Append(boleto.DigitoConta);
            sb.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 6, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
            sb.Append("01");
            sb.Append("00");
            sb.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Esquerda)); //deangencia endereço cliente
            // A is written only when an avalista name is present, otherwise a space.
            sb.Append(string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial) ? " " : "A");
            sb.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Esquerda)); //deangencia endereço avalista
            sb.Append("000");
            sb.Append("0");
            sb.Append("00000");
            sb.Append("0");
            sb.Append("000000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Esquerda));
            // Cedente writes 2 and Banco writes 1; any other Emitente appends nothing.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    sb.Append("2");
                    break;

                case Emitente.Banco:
                    sb.Append("1");
                    break;
            }

            sb.Append("01");

            if (abatimento)
                sb.Append("04");
            else
                sb.Append("01");

            // Only the digits of NumeroDocumento are kept, given a width of 10 with zero fill.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.NumeroDocumento), 10, "0", AlinhametoValor.Direita));
            sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Amount in cents with 13 digits, e.g. Valor 150.75 gives 15075 and 0000000015075.
            sb.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            sb.Append("756");
            sb.Append(boleto.Agencia);
            sb.Append(boleto.DigitoAgencia);
            sb.Append("01");

            // A blank Aceite is set to N on the slip itself, so the change stays after the file is
            // built; N writes 0 and any other value writes 1.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";

            sb.Append(boleto.Aceite == "N" ? "0" : "1");
            sb.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);

            // CodigoProtesto 1 to 4 map to 03, 05, 10 and 07, and any other code gives 00. The
            // same mapping is written again near the end of the record.
            if (boleto.CodigoProtesto == 1)
                sb.Append("03");
            else if (boleto.CodigoProtesto == 2)
                sb.Append("05");
            else if (boleto.CodigoProtesto == 3)
                sb.Append("10");
            else if (boleto.CodigoProtesto == 4)
                sb.Append("07");
            else
                sb.Append("00");

            if (boleto.CodigoJurosMora == 1)
                sb.Append("01");
            else
                sb.Append("00");

            // Rates are scaled by 10000 into six digits, e.g. JurosMora 0.033 gives 330 and
            // 000330, and Multa 2 gives 020000.
            sb.AppendFormat("{0:000000}", boleto.JurosMora * 10000);
            sb.AppendFormat("{0:000000}", boleto.Multa * 10000);
            sb.Append("2");
            sb.Append("000000");
            sb.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Direita));//Desconto bonificação por dia
            sb.Append(FuncoesHelper.FormataCampo("9", 13, "0", AlinhametoValor.Esquerda));//Valor do IOF de seguro

            // Only the abatement record carries ValorAbatimento in cents; the normal record writes
            // 13 zeros.
            if (abatimento)
                sb.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);
            else
                sb.Append("0000000000000");

            // Same 11-character rule for the payer, so a null Cli_CPFCNPJ gives 02.
            sb.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with spaces and trimmed before the width of
            // 37, e.g. Rua A, 10 and an empty complement give RUA A 10.
            sb.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 37, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            // As in the 240 layout, only the digits of the CEP are kept.
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // Without an avalista name the 40 characters are blank.
            if (string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
                sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            else
                sb.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));

            if (boleto.CodigoProtesto == 1)
                sb.Append("03");
            else if (boleto.CodigoProtesto == 2)
                sb.Append("05");
            else if (boleto.CodigoProtesto == 3)
                sb.Append("10");
            else if (boleto.CodigoProtesto == 4)
                sb.Append("07");
            else
                sb.Append("00");

            sb.Append(" ");
            sb.AppendFormat("{0:000000}", sequencial);

            return sb.ToString();
        }

        /// <summary>
        /// Holds only its type, blank filler and the last value of the counter, which equals the
        /// count of all records, header and trailer included.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            var sb = new StringBuilder();
            sequencial++;
            sb.Append("9");
            sb.Append(FuncoesHelper.FormataCampo(" ", 193, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:000000}", sequencial);

            return sb.ToString();
        }
        #endregion
    }
}
