/*
 * Builds a Daycoval CNAB 400 remittance file from an MV_RemessaBoleto. Gerar names the file from
 * the first boleto and the file type, then GerarRemessa writes a header, one detail per boleto
 * with an optional invoice record after it, and a trailer. One sequencial counter is passed by ref
 * through every record builder, so the last six digits of each record number it from 1 in output
 * order. The header reads cedente data from the first boleto only, while each detail reads its own
 * boleto. When GravarArquivo is set, the finished content is also written to disk.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Daycoval.Layouts
{
    internal class CNAB400
    {
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo ret = new MV_Arquivo();

            try
            {
                // Only the first boleto feeds the file name and the header. If Boletos is empty
                // this is null, so building the name or the header throws, and the catch below
                // wraps that exception.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                // Any other TipoArquivo leaves Nome and Extensao at their defaults. Sistema
                // example: abbreviation ABC, 5 March and sequence 3 give ABC05033.TXT.
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        ret.Nome = String.Format("{0}{1:ddMM}{2}.TXT", boleto.AbreviaturaArquivo, DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        ret.Extensao = Extencion.TXT;
                        break;
                    case TipoArquivo.Finnet:
                        ret.Nome = String.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        ret.Extensao = Extencion.REM;
                        break;
                }

                ret.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    ret.Diretorio = FuncoesHelper.GravarArquivoDisco(ret.Conteudo, ret.Nome, ret.Extensao);
            }
            catch (Exception ex)
            {
                // Rethrown as a plain Exception with the same message and the original as
                // InnerException, so callers see only the base type.
                throw new Exception(ex.Message, ex);
            }

            return ret;
        }

        #region Métodos

        /// <summary>
        /// Header and trailer use AppendLine, and each detail line already ends with its own line
        /// break, so every record ends with a newline. Two boletos, the first with an NFeID: header
        /// 1, detail 2, invoice 3, detail 4, trailer 5.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder ret = new StringBuilder();
            // Every builder increments this before writing, so the header is record 000001.
            int sequencial = 0;

            ret.AppendLine(GerarHeader(boleto, ref sequencial));
            ret.Append(GerarDetalhe(ref sequencial));
            ret.AppendLine(GerarTrailer(ref sequencial));

            return ret.ToString();
        }

        #region Parte Header

        /// <summary>
        /// The literal and fixed widths here add to 400: 1+1+7+2+15+20+30+3+15+6+294+6. The date is
        /// the generation date, not a boleto date.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder ret = new StringBuilder();
            sequencial++;

            ret.Append("0");
            ret.Append("1");
            ret.Append("REMESSA");
            ret.Append("01");
            ret.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, " ", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            ret.Append("707");
            ret.Append("BANCO DAYCOVAL ");
            ret.AppendFormat("{0:ddMMyy}", DateTime.Now);
            ret.Append(FuncoesHelper.FormataCampo(" ", 294, " ", AlinhametoValor.Esquerda));
            ret.AppendFormat("{0:000000}", sequencial);

            return ret.ToString();
        }

        #endregion

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder ret = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                ret.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));

                // An invoice record follows its boleto only when NFeID is non-blank, and it takes
                // the next sequence number.
                if (!string.IsNullOrWhiteSpace(boleto.NFeID))
                    ret.AppendLine(GerarRegistroNotaFiscal(boleto, ref sequencial));
            }

            return ret.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder ret = new StringBuilder();
            sequencial++;

            ret.Append("1");
            // Avalista document type: exactly 11 characters gives 01, and any other length or null
            // gives 02.
            ret.Append(boleto.Aval_CPFCNPJ?.Length == 11 ? "01" : "02");
            ret.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            ret.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, " ", AlinhametoValor.Esquerda));
            // Only the digits of NumeroDocumento are kept, in a 25-wide field here and again in a
            // 10-wide field below.
            ret.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.NumeroDocumento), 25, " ", AlinhametoValor.Direita));
            ret.Append(TextoHelper.Substring(boleto.NossoNumero, 2, 8));
            ret.Append(FuncoesHelper.FormataCampo(" ", 37, " ", AlinhametoValor.Esquerda));
            ret.Append("6");
            ret.Append("01");
            ret.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.NumeroDocumento), 10, " ", AlinhametoValor.Direita));
            ret.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Amount in cents over 13 digits: 123.45 becomes 12345, written 0000000012345.
            ret.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            ret.Append("707");
            ret.Append("0000");
            ret.Append("0");
            ret.Append("01");
            ret.Append("N");
            ret.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);
            ret.Append("00");
            ret.Append("00");
            ret.Append("0000000000000");
            ret.Append("000000");
            ret.Append("0000000000000");
            ret.Append("0000000000000");
            ret.Append("0000000000000");
            // Sacado type: up to 11 characters gives 01. A null document makes the lifted
            // comparison false, so it gives 02.
            ret.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));
            // Street, number and complement are joined with spaces and trimmed, so missing parts
            // leave no spaces at the edges before the 40-wide fill.
            ret.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // A blank avalista name becomes 30 spaces, so the fields after it keep their
            // positions.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
                ret.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            else
                ret.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda));
            ret.Append("00");
            ret.Append("0");
            ret.AppendFormat("{0:000000}", sequencial);

            return ret.ToString();
        }

        /// <summary>
        /// Type-4 invoice record whose widths 1+15+13+8+44+313+6 add to 400. Its date has a
        /// four-digit year, unlike the detail dates.
        /// </summary>
        private string GerarRegistroNotaFiscal(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder ret = new StringBuilder();
            sequencial++;

            ret.Append("4");
            ret.Append(FuncoesHelper.FormataCampo(boleto.NumeroNota.ToString(), 15, " ", AlinhametoValor.Direita));
            // Rounded to two places before scaling to cents: 10.456 becomes 10.46 and then 1046.
            ret.AppendFormat("{0:0000000000000}", ConversorHelper.Round(boleto.ValorContabilNota, 2) * 100);
            ret.AppendFormat("{0:ddMMyyyy}", boleto.DataEmissaoNota);
            ret.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, "0", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(" ", 313, " ", AlinhametoValor.Esquerda));
            ret.AppendFormat("{0:000000}", sequencial);

            return ret.ToString();
        }

        /// <summary>
        /// Trailer widths are 1+393+6 = 400. Its sequence number equals the total record count,
        /// header included.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder ret = new StringBuilder();
            sequencial++;

            ret.Append("9");
            ret.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            ret.AppendFormat("{0:000000}", sequencial);

            return ret.ToString();
        }

        #endregion
    }
}
