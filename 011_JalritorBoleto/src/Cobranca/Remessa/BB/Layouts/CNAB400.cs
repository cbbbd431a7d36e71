/*
 * Builds a fixed-width remittance file from an MV_RemessaBoleto. Gerar names the file from the
 * first boleto and the file type, and GerarRemessa writes one header line, the detail lines and
 * one trailer line; the text can then be written to disk. A single sequencial counter is passed by
 * ref through every record builder, so each line ends with its six-digit position in write order,
 * starting at 1 for the header. For each boleto the detail pass writes a main record, then a
 * second record when ValorAbatimento is positive, then a fine record when Multa is positive.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Remessa.BB.Layouts
{
    internal class CNAB400
    {
        /// <summary>
        /// Set once in the constructor; its Boletos, flags and sequence fields feed every record
        /// builder below.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Returns the file with its content and, for the Sistema and Finnet types, its name and
        /// extension.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();
            try
            {
                // Only the first boleto supplies the file name fields and the header's account
                // data; the other boletos appear only in detail records.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                #region Definicoes de nome do arquivo
                // Any other TipoArquivo leaves Nome and Extensao unset, but the content is still
                // generated.
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        arquivo.Nome = $"{TextoHelper.Substring(boleto.CodigoCedente, 0, 5)}{boleto.Carteira}{FuncoesHelper.MesArquivo()}{DateTime.Now:dd}.CRM";
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        // The bank number is padded to three digits, so a
                        // NumeroBancoNomenclaturaFinnet of 1 gives a name starting "COB.001.".
                        arquivo.Nome = $"COB.{boleto.NumeroBancoNomenclaturaFinnet:000}.{boleto.ContaCedenteNomenclaturaFinnet}{DateTime.Now:ddMMyy}{_remessaBoleto.SequencialCobrancaFinnet}.REM";
                        arquivo.Extensao = Extencion.REM;
                        break;
                    default:
                        break;
                }
                #endregion

                arquivo.Conteudo = GerarRemessa(boleto);

                // Diretorio is filled only when the file is written; otherwise the caller gets
                // just the name and content.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Rethrows with the same message, keeping the original exception as the inner
                // exception.
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder geradorRemessa = new StringBuilder();

            int sequencial = 0;

            // The header must be built first so it takes sequence 1. Details use Append because
            // each detail line already ends with its own line break. The trailer takes the last
            // number, and the text ends with a line break.
            geradorRemessa.AppendLine(GerarHeader(boleto, ref sequencial));
            geradorRemessa.Append(GerarDetalhe(ref sequencial));
            geradorRemessa.AppendLine(GerarTrailer(ref sequencial));

            return geradorRemessa.ToString();
        }

        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder header = new StringBuilder();

            // The counter starts at 0 in GerarRemessa, so the header is always record 000001.
            sequencial++;

            // The widths appended in this header add up to 400 characters, matching the trailer
            // and the fine record.
            header.Append("0");
            header.Append("1");
            header.Append("REMESSA");
            header.Append("01");
            header.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.Conta, 8, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            header.Append($"{boleto.NumeroBanco:000}");
            header.Append("BANCODOBRASIL  ");
            header.Append($"{DateTime.Now:ddMMyy}");
            // SequenciaArquivo is padded to seven digits, so 12 becomes 0000012.
            header.Append($"{_remessaBoleto.SequenciaArquivo:0000000}");
            header.Append(FuncoesHelper.FormataCampo(" ", 22, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 7, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(" ", 258, " ", AlinhametoValor.Esquerda));
            header.Append($"{sequencial:000000}");

            return header.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();

            // With two boletos where only the first has an abatimento, the records are numbered
            // header 1, boleto 2, abatimento 3, second boleto 4, trailer 5.
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));
                if (boleto.ValorAbatimento > 0)
                    detalhe.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));
                if (boleto.Multa > 0)
                    detalhe.AppendLine(GerarDetalheRegistroMulta(boleto, ref sequencial));
            }

            return detalhe.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder detalhe = new StringBuilder();

            // Called once per main record and once per abatimento record, so each gets its own
            // number.
            sequencial++;

            detalhe.Append("7");
            // A document of up to 11 characters gives "01", a longer one gives "02", and a null
            // document also gives "02" because the lifted comparison is false.
            detalhe.Append((boleto.Emi_CNPJ?.Length <= 11) ? "01" : "02");
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Conta, 8, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 7, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 17, " ", AlinhametoValor.Esquerda));
            detalhe.Append("00");
            detalhe.Append("00");
            detalhe.Append("   ");
            detalhe.Append((string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial)) ? " " : "A");
            detalhe.Append("   ");
            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.Substring(boleto.Carteira, 2, 3), 3, " ", AlinhametoValor.Esquerda));
            detalhe.Append("0");
            detalhe.Append("000000");
            detalhe.Append((boleto.CodigoCarteira == 2) ? "02VIN" : "     ");
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 2, " ", AlinhametoValor.Esquerda));
            // The abatimento copy repeats the main record but writes "04" here instead of "01".
            detalhe.Append(abatimento ? "04" : "01");
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
            detalhe.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // The amount goes in cents with no separator, so a Valor of 150.75 becomes 15075 and
            // is written as 0000000015075.
            detalhe.AppendFormat("{0:0000000000000}", (boleto.Valor * 100));
            detalhe.Append("001");
            detalhe.Append("0000");
            detalhe.Append(" ");
            detalhe.Append("01");
            // Assigns the "N" default on the boleto itself, so the caller's object is changed.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            detalhe.Append(boleto.Aceite);
            detalhe.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);

            // A protest writes "06". Without one, "07" is written for CodigoCarteira 2 and "00"
            // otherwise.
            if (boleto.Protesto)
            {
                detalhe.Append("06");
            }
            else
            {
                if (boleto.CodigoCarteira == 2)
                    detalhe.Append("07");
                else
                    detalhe.Append("00");
            }

            detalhe.Append("00");
            // The interest field is Valor times JurosMora, written in cents: a Valor of 200 with
            // JurosMora 0.5 gives 1.00, written as 0000000000100. Any other CodigoJurosMora writes
            // zeros.
            if (boleto.CodigoJurosMora == 1)
                detalhe.AppendFormat("{0:0000000000000}", ((boleto.Valor * boleto.JurosMora / 100) * 100));
            else
                detalhe.Append("0000000000000");
            detalhe.Append("000000");
            detalhe.Append("0000000000000");
            detalhe.Append("0000000000000");
            // Only the abatimento copy carries the amount; the main record writes zeros here.
            if (abatimento)
                detalhe.AppendFormat("{0:0000000000000}", (boleto.ValorAbatimento * 100));
            else
                detalhe.Append("0000000000000");
            detalhe.Append((boleto.Cli_CPFCNPJ?.Length <= 11) ? "01" : "02");
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            // Accents are removed only when RemoverAcentosArquivo is set. Upper-casing is applied
            // after padding, so the field width is unchanged.
            detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos(boleto.Cli_NomeRazaoSocial) : boleto.Cli_NomeRazaoSocial, 37, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append("   ");
            detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim()) : (boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos(boleto.Cli_Bairro) : boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos(boleto.Cli_Cidade) : boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda).ToUpper());
            // Each branch fills 40 characters: message 40; name 21, a space, "CNPJ" and a
            // 14-character document; or name 25, a space, "CPF" and an 11-character document.
            if (string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos(boleto.Mensagem) : boleto.Mensagem, 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                // Only a document of exactly 14 characters takes the CNPJ branch; any other
                // length, including null, takes the CPF branch.
                if (boleto.Aval_CPFCNPJ?.Length == 14)
                {
                    detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos(boleto.Aval_NomeRazaoSocial) : boleto.Aval_NomeRazaoSocial, 21, " ", AlinhametoValor.Esquerda));
                    detalhe.Append(" ");
                    detalhe.Append("CNPJ");
                    detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 14, " ", AlinhametoValor.Esquerda));
                }
                else
                {
                    detalhe.Append(FuncoesHelper.FormataCampo((_remessaBoleto.RemoverAcentosArquivo) ? TextoHelper.RemoveAcentos(boleto.Aval_NomeRazaoSocial) : boleto.Aval_NomeRazaoSocial, 25, " ", AlinhametoValor.Esquerda));
                    detalhe.Append(" ");
                    detalhe.Append("CPF");
                    detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 11, " ", AlinhametoValor.Esquerda));
                }
            }
            // The number of protest days is written only when protest is set, padded to two
            // digits.
            if (boleto.Protesto)
                detalhe.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            else
                detalhe.Append("00");
            detalhe.Append("N");
            detalhe.AppendFormat("{0:000000}", sequencial);

            return detalhe.ToString();
        }

        private string GerarDetalheRegistroMulta(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalheRegistroMulta = new StringBuilder();

            sequencial++;

            // The fine record uses the due date and the Multa value in cents over 12 digits, so a
            // Multa of 5 becomes 000000000500. The widths appended here add up to 400.
            detalheRegistroMulta.Append("5");
            detalheRegistroMulta.Append("99");
            detalheRegistroMulta.Append("2");
            detalheRegistroMulta.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            detalheRegistroMulta.AppendFormat("{0:000000000000}", (boleto.Multa * 100));
            detalheRegistroMulta.Append("   ");
            detalheRegistroMulta.Append(FuncoesHelper.FormataCampo(" ", 369, " ", AlinhametoValor.Esquerda));
            detalheRegistroMulta.AppendFormat("{0:000000}", sequencial);

            return detalheRegistroMulta.ToString();
        }

        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder trailer = new StringBuilder();

            sequencial++;

            // The trailer is "9", 393 spaces and the final sequence number, making 400 characters
            // that hold the count of all lines, header included.
            trailer.Append("9");
            trailer.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            trailer.AppendFormat("{0:000000}", sequencial);

            return trailer.ToString();
        }
    }
}
