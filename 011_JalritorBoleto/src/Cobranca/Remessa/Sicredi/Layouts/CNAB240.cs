/*
 * Builds a Sicredi CNAB 240 remittance. Gerar names the file from the first slip and the file
 * type. GerarRemessa writes a file header, a batch header, segments P and Q for each slip plus
 * segment R when its Multa is above zero, a batch trailer and a file trailer. The ref counter
 * numbers only the detail segments, and the trailers add 2 and 4 to it to count the header and
 * trailer records. Segment P writes defaults for Aceite, CodigoJurosMora and CodigoProtesto back
 * onto the slip, so the input changes as a side effect.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Sicredi.Layouts
{
    using System;
    using System.Linq;
    using System.Text;

    using Entidades;
    using Jalritor.Boleto.Entidades;

    using FuncoesHelper = Jalritor.Boleto.Cobranca.UtilBoleto.FuncoesHelper;
    using Emitente = Jalritor.Boleto.Cobranca.UtilBoleto.Emitente;
    using TextoHelper = Evvavex.Util.TextoHelper;
    using ConversorHelper = Evvavex.Util.ConversorHelper;

    internal class CNAB240
    {
        #region Atributos

        /// <summary>
        /// Request read by every builder: Boletos drive the segments, and file type, sequences and
        /// write flag steer Gerar and the headers.
        /// </summary>
        private readonly MV_RemessaBoleto _remessaBoleto;

        #endregion

        #region Construtores

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        #endregion

        #region Metodos

        /// <summary>
        /// Returns the named file with its content; a TipoArquivo other than Sistema or Finnet
        /// leaves Nome and Extensao as a new MV_Arquivo holds them. Any exception is rethrown
        /// wrapped, with the same message.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            var remessa = new MV_Arquivo();

            try
            {
                // Names, headers and trailers take their bank, account and company data from this
                // first slip.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:

                        // Sistema files end in .CRM with the CRM extension, while Finnet files end
                        // in .REM. The name is TextoHelper.Substring(CodigoCedente, 0, 5), the
                        // month code from MesArquivo and the day, so the 7th gives a name ending
                        // in 07.CRM.
                        remessa.Nome = string.Format("{0}{1}{2:dd}.CRM",
                            TextoHelper.Substring(boleto.CodigoCedente, 0, 5),
                            FuncoesHelper.MesArquivo(),
                            DateTime.Now);

                        remessa.Extensao = Extencion.CRM;

                        break;

                    case TipoArquivo.Finnet:

                        remessa.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                            boleto.NumeroBancoNomenclaturaFinnet,
                            boleto.ContaCedenteNomenclaturaFinnet,
                            DateTime.Now,
                            _remessaBoleto.SequencialCobrancaFinnet);

                        remessa.Extensao = Extencion.REM;

                        break;
                }

                remessa.Conteudo = GerarRemessa(boleto);

                // When asked, the content is saved and the value from GravarArquivoDisco is kept
                // in Diretorio.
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
        /// The counter starts at 0 and only the detail builders raise it, so after the loop it
        /// equals the number of segments. E.g. two slips, one with Multa, give P, Q, P, Q, R
        /// numbered 1 to 5, a batch trailer count of 7 and a file trailer count of 9, which is
        /// every record in the file.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            var retorno = new StringBuilder();
            var sequencial = 0;

            retorno.AppendLine(GerarHeader(boleto));
            retorno.AppendLine(GerarHeaderLote(boleto));

            retorno.Append(GerarDetalhe(ref sequencial));

            retorno.AppendLine(GerarTrailerLote(boleto, sequencial));
            retorno.AppendLine(GerarTrailer(boleto, sequencial));

            return retorno.ToString();
        }

        /// <summary>
        /// File header: bank in three digits, batch 0000 and type 0, then the company and account
        /// data and today's date and time.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            var sb = new StringBuilder();
            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0000");
            sb.Append("0");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));

            // Up to 11 characters gives 1 and longer gives 2; a null Emi_CNPJ compares as false
            // and gives 2.
            if (boleto.Emi_CNPJ?.Length <= 11)
                sb.Append("1");
            else
                sb.Append("2");

            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(" ");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("SICREDI", 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            sb.Append("1");
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sb.AppendFormat("{0:HHmmss}", DateTime.Now);
            // SequenciaArquivo is written in six digits here and in eight in the batch header,
            // e.g. 42 gives 000042.
            sb.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            sb.Append("081");
            sb.Append("01600");
            sb.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return sb.ToString();
        }

        /// <summary>
        /// Batch header for batch 0001, the number that every segment and the batch trailer also
        /// carry.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            var sb = new StringBuilder();
            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("1");
            sb.Append("R");
            sb.Append("01");
            sb.Append("  ");
            sb.Append("040");
            sb.Append(" ");

            if (boleto.Emi_CNPJ?.Length <= 11)
                sb.Append("1");
            else
                sb.Append("2");

            // The company document has a width of 15 here against 14 in the file header.
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            sb.Append(" ");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));
            sb.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sb.Append("00000000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return sb.ToString();
        }

        /// <summary>
        /// Each slip gets P then Q, and R follows only when Multa is above zero; each builder
        /// raises the shared counter once.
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

        /// <summary>
        /// Builds segment P: the next counter value in five digits, the account, NossoNumero,
        /// amounts in cents and the interest, discount and protest blocks.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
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
            sb.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda));
            sb.Append("1");

            if (boleto.Registro)
                sb.Append("1");
            else
                sb.Append("2");

            sb.Append("1");

            // Cedente writes 22 and Banco writes 11; any other Emitente appends nothing.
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
            // Amount in cents with 15 digits, e.g. Valor 150.75 gives 000000000015075.
            sb.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            sb.Append("00000");
            sb.Append(" ");
            sb.Append("03");

            // A blank Aceite is stored as N on the slip and written as the letter itself, unlike
            // the 0 or 1 of the 400 layout.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";

            sb.Append(boleto.Aceite);
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);

            // A CodigoJurosMora of 0 is stored as 3 on the slip before use.
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3;

            // Interest is written only when JurosMora is above zero: the code digit, eight zeros
            // for the date and the amount. Otherwise the block is 3 and zeros, whatever the code.
            if (boleto.JurosMora > 0)
            {
                sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                sb.Append("00000000");

                // Code 1 converts the percentage into a money amount, e.g. Valor 200 and JurosMora
                // 1 give 2.00; the slip keeps its percentage.
                if (boleto.CodigoJurosMora == 1)
                {
                    var jurosMoraValor = ConversorHelper.Round((boleto.Valor * boleto.JurosMora / 100), 2);
                    sb.AppendFormat("{0:000000000000000}", jurosMoraValor * 100);
                }
                else
                {
                    // Codes other than 1 write JurosMora itself scaled by 100, e.g. 2.5 gives
                    // 000000000000250.
                    sb.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
                }
            }
            else
            {
                sb.Append("3");
                sb.Append("00000000");
                sb.Append("000000000000000");
            }

            // The discount code is written first. A code above zero adds DataVencimento as the
            // date and, for codes 1 to 3, an amount, while any other positive code adds the date
            // alone.
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));

            if (boleto.CodigoDesconto > 0)
            {
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                        // Code 3 writes a daily figure, Valor times DescontoAntecipacao over 100
                        // over 30, rounded to cents: Valor 300 and 3 give 0.30 and
                        // 000000000000030.
                        sb.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.Valor * boleto.DescontoAntecipacao / 100 / 30, 2) * 100);
                        break;
                }
            }
            else
            {
                sb.Append("00000000");
                sb.Append("000000000000000");
            }
            sb.Append("000000000000000");
            // ValorAbatimento in cents, so zero gives 15 zeros.
            sb.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));

            // A CodigoProtesto of 0 is stored as 3 on the slip. Only a true Protesto writes the
            // code and NumeroDiasProtesto; otherwise 3 and 00 are written.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;

            if (boleto.Protesto)
            {
                sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                sb.Append("3");
                sb.Append("00");
            }
            sb.Append("1");
            sb.Append("060");
            sb.Append("09");
            sb.Append("0000000000");
            sb.Append(" ");

            return sb.ToString();
        }

        /// <summary>
        /// Builds segment Q with the payer and avalista data and the next counter value.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("Q");
            sb.Append(" ");
            sb.Append("01");

            // Up to 11 characters gives 1 and longer gives 2; a null Cli_CPFCNPJ gives 2.
            if (boleto.Cli_CPFCNPJ?.Length <= 11)
                sb.Append("1");
            else
                sb.Append("2");

            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with spaces and trimmed before the width of
            // 40, then upper-cased.
            sb.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            // The avalista block is filled only when a name is present, and its type comes from
            // Aval_CPFCNPJ by the same 11-character rule. Without a name the block is 0, 15 zeros
            // and 40 spaces.
            var sacadorAvalista = !string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial);
            if (sacadorAvalista)
            {
                if (boleto.Aval_CPFCNPJ?.Length <= 11)
                    sb.Append("1");
                else
                    sb.Append("2");

                sb.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                sb.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                sb.Append("0");
                sb.Append("000000000000000");
                sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            }

            sb.Append("000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return sb.ToString();
        }

        /// <summary>
        /// Builds segment R, which is reached only when Multa is above zero: code 2, eight zeros
        /// for the date, then Multa scaled by 100, e.g. 2 gives 000000000000200.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            var sb = new StringBuilder();
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("R");
            sb.Append(" ");
            sb.Append("01");
            sb.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            sb.Append("2");
            sb.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            sb.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));
            sb.Append(" ");
            sb.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            sb.Append("  ");
            sb.Append("0");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }

        /// <summary>
        /// The record count adds 2 to the segment count for the batch header and this trailer, e.g.
        /// 5 segments give 000007; the totals after it are fixed zeros.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            var sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("5");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:000000}", (sequencial + 2));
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

        /// <summary>
        /// The record count adds 4 for the file header, batch header, batch trailer and this
        /// trailer, e.g. 5 segments give 000009; the 000001 before it is fixed.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            var sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("9999");
            sb.Append("9");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            sb.Append("000001");
            sb.AppendFormat("{0:000000}", (sequencial + 4));
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }
        #endregion
    }
}
