/*
 * Builds a fixed-width CNAB 400 remittance from an MV_RemessaBoleto and can write it to disk.
 * Gerar names the file from the request and its first boleto, then GerarRemessa joins a header,
 * the detail records and a trailer. A sequence counter is passed by reference through the builders
 * and numbers every record in file order. Each boleto gives one detail record, plus a second one
 * for its abatimento when ValorAbatimento is positive.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Unavanti.Layouts
{
    internal class CNAB400
    {
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Needs at least one boleto. With an empty list, boleto is null, the header step throws,
        /// and the catch rethrows a plain Exception with the same message.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivoRemessa = new MV_Arquivo();

            try
            {
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // On 5 March with SequenciaArquivo 7 this gives CB050307.REM; a
                        // TipoArquivo other than these two leaves Nome and Extensao unset.
                        arquivoRemessa.Nome = $"CB{DateTime.Now.ToString("ddMM")}{_remessaBoleto.SequenciaArquivo.ToString("00")}.REM";
                        arquivoRemessa.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivoRemessa.Nome = $"COB.{boleto.NumeroBancoNomenclaturaFinnet.ToString("000")}.{boleto.ContaCedenteNomenclaturaFinnet}{DateTime.Now.ToString("ddMMyy")}{_remessaBoleto.SequencialCobrancaFinnet}.REM";
                        arquivoRemessa.Extensao = Extencion.REM;
                        break;
                }

                arquivoRemessa.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    arquivoRemessa.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivoRemessa.Conteudo, arquivoRemessa.Nome, arquivoRemessa.Extensao);

            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return arquivoRemessa;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {

            StringBuilder remessa = new StringBuilder();
            int sequencial = 0;

            // The order matters because all three builders share sequencial. Details use Append
            // because each detail record already ends with a newline.
            remessa.AppendLine(GerarHeader(boleto, ref sequencial));
            remessa.Append(GerarDetalhe(ref sequencial));
            remessa.AppendLine(GerarTrailer(boleto, ref sequencial));

            return remessa.ToString();

        }

        /// <summary>
        /// The header comes to 400 characters when each FormataCampo result has its given width:
        /// Convenio zero-filled to 20, then Emi_RazaoSocial, bank code 460, today's ddMMyy date and
        /// the seven-digit file sequence.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder linha = new StringBuilder();
            sequencial++;
            linha.Append("0");
            linha.Append("1");
            linha.Append("REMESSA");
            linha.Append("01");
            linha.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            linha.Append("460");
            linha.Append(FuncoesHelper.FormataCampo("UNA", 15, " ", AlinhametoValor.Esquerda));
            linha.Append(string.Format("{0:ddMMyy}", DateTime.Now));
            linha.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            linha.Append("MX");
            linha.Append(string.Format("{0:0000000}", _remessaBoleto.SequenciaArquivo));
            linha.Append(FuncoesHelper.FormataCampo(" ", 277, " ", AlinhametoValor.Esquerda));
            // The literal 000001 agrees with sequencial because the header is always the first
            // record.
            linha.Append("000001");

            return linha.ToString();
        }
        /// <summary>
        /// Two boletos, only the second with a ValorAbatimento, give detail records 2, 3 and 4, so
        /// the trailer becomes 5.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder oRetorno = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                oRetorno.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));
                if (boleto.ValorAbatimento > 0)
                    oRetorno.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));
            }

            return oRetorno.ToString();
        }
        /// <summary>
        /// Builds one detail record. The abatimento flag switches the occurrence code from 01 to 04
        /// and fills the abatimento amount; every other field matches the boleto's ordinary record.
        /// </summary>
        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder linha = new StringBuilder();
            sequencial++;
            linha.Append("1");
            linha.Append(FuncoesHelper.FormataCampo("0", 20, "0", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo("0", 3, "0", AlinhametoValor.Esquerda));
            // Flag 2 is followed by Multa times 100 in four digits, so a Multa of 2 writes 20200;
            // with no Multa the five characters are 00000.
            if (boleto.Multa > 0)
            {
                linha.Append("2");
                linha.Append(string.Format("{0:0000}", boleto.Multa * 100));
            }
            else
            {
                linha.Append("0");
                linha.Append("0000");
            }

            // Only Cedente and Banco write this 12-character field: NossoNumero zero-filled to 12,
            // or 11 zeros and a blank.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    linha.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
                    break;
                case Emitente.Banco:
                    linha.Append(FuncoesHelper.FormataCampo("0", 11, "0", AlinhametoValor.Direita));
                    linha.Append(" ");
                    break;
            }

            linha.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
            linha.Append("2");
            linha.Append("0");
            linha.Append(FuncoesHelper.FormataCampo(" ", 14, " ", AlinhametoValor.Direita));
            if (abatimento)
                linha.Append("04"); // Tipo de Abatimento
            else
                linha.Append("01");
            linha.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
            linha.Append(string.Format("{0:ddMMyy}", boleto.DataVencimento));

            // Amounts are written in cents over 13 digits: a Valor of 150.75 becomes 15075, shown
            // as 0000000015075.
            linha.Append(string.Format("{0:0000000000000}", boleto.Valor * 100));

            linha.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Direita));
            linha.Append("01");
            linha.Append("N");
            linha.Append(string.Format("{0:ddMMyy}", boleto.DataDocumento));
            linha.Append(FuncoesHelper.FormataCampo("0", 4, "0", AlinhametoValor.Direita));
            // Valor times JurosMora percent, in cents: Valor 150 with JurosMora 2 gives 150 times
            // 2 / 100 = 3, times 100 = 300. Without JurosMora the field is 13 zeros.
            if (boleto.JurosMora > 0)
                linha.Append(string.Format("{0:0000000000000}", boleto.Valor * boleto.JurosMora / 100 * 100));
            else
                linha.Append("0000000000000");
            // The date and amount are written only for CodigoDesconto 1 with a positive
            // DescontoPontualidadeValor, using the due date as the date; otherwise 19 zeros cover
            // both.
            if (boleto.CodigoDesconto == 1 && boleto.DescontoPontualidadeValor > 0)
            {
                linha.Append(string.Format("{0:ddMMyy}", boleto.DataVencimento));
                linha.Append(string.Format("{0:0000000000000}", boleto.DescontoPontualidadeValor * 100));

            }
            else
            {
                linha.Append(FuncoesHelper.FormataCampo("0", 19, "0", AlinhametoValor.Direita));
            }
            linha.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Direita));
            // The abatimento amount appears only on the extra record; the ordinary record carries
            // zeros here.
            if (abatimento)
                linha.Append(string.Format("{0:0000000000000}", boleto.ValorAbatimento * 100));
            else
                linha.Append("0000000000000");
            // Cli_CPFCNPJ is reduced to digits. Up to 11 digits is marked 01, longer values 02,
            // and a null result also gives 02 because the lifted comparison is false.
            var cliCpfCnpj = TextoHelper.SomenteNumeros(boleto.Cli_CPFCNPJ);
            linha.Append(cliCpfCnpj?.Length <= 11 ? "01" : "02");
            linha.Append(FuncoesHelper.FormataCampo(cliCpfCnpj, 14, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));

            // The digits-only value is written back onto the boleto, so generating the file
            // changes the caller's object.
            boleto.Aval_CPFCNPJ = TextoHelper.SomenteNumeros(boleto.Aval_CPFCNPJ);
            // Fills 15 characters. A 14-digit value gets a leading 0. An 11-digit value becomes
            // its first nine digits, 0000 and its last two, so 12345678901 becomes
            // 123456789000001. Any other length, or null, writes 15 blanks.
            switch (boleto.Aval_CPFCNPJ?.Length)
            {
                case 14:
                    linha.Append("0");
                    linha.Append(boleto.Aval_CPFCNPJ);
                    break;
                case 11:
                    linha.Append(TextoHelper.Substring(boleto.Aval_CPFCNPJ, 0, 9) + "0000" + TextoHelper.Substring(boleto.Aval_CPFCNPJ, 9, 2));
                    break;
                default:
                    linha.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita));
                    break;
            }

            linha.Append(FuncoesHelper.FormataCampo(" ", 2, " ", AlinhametoValor.Esquerda));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 43, " ", AlinhametoValor.Esquerda).ToUpper());
            // The six-digit sequence closes a 400-character record when one of the two Emitente
            // cases matched.
            linha.Append(string.Format("{0:000000}", sequencial));

            return linha.ToString();
        }

        /// <summary>
        /// Type 9, 393 blanks and the final sequence number, which equals the total record count
        /// including header and trailer.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder linha = new StringBuilder();
            sequencial++;
            linha.Append("9");
            linha.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            linha.Append(string.Format("{0:000000}", sequencial));
            return linha.ToString();
        }
    }
}
