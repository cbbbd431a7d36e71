/*
 * Builds a Pine CNAB 400 remittance file from an MV_RemessaBoleto. Gerar names the file, then
 * GerarRemessa writes a header, the details and a trailer, with one sequencial counter passed by
 * ref that numbers every record from 1 in output order. Each boleto yields a detail record. A
 * second detail carrying the abatement follows when ValorAbatimento is positive, and an invoice
 * record follows only for model 55 with an NFeID. Detail records also encode the fine, the protest
 * and the daily interest from each boleto. When GravarArquivo is set, the content is also written
 * to disk.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Pine.Layouts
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
                // Only the first boleto feeds the Finnet name and the header. If Boletos is empty
                // this is null, and the header throws.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                // Sistema names use only the date, so 5 March gives COB840503.REM. Any other
                // TipoArquivo leaves Nome and Extensao unset.
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        ret.Nome = String.Format("COB84{0:ddMM}.REM", DateTime.Now);
                        ret.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        // The bank number is zero-filled to three digits (7 gives 007), followed
                        // by the account, the date as ddMMyy and the Finnet sequence.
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
                // Wraps any failure in a plain Exception with the same message, keeping the
                // original as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return ret;
        }

        #region Métodos

        /// <summary>
        /// Header and trailer use AppendLine, and details carry their own line breaks, so each
        /// record ends with a newline. Header is 1, details and extra records follow, and the
        /// trailer's number is the total record count.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder ret = new StringBuilder();
            int sequencial = 0;

            ret.AppendLine(GerarHeader(boleto, ref sequencial));
            ret.Append(GerarDetalhe(ref sequencial));
            ret.AppendLine(GerarTrailer(ref sequencial));

            return ret.ToString();
        }

        #region Parte Header

        /// <summary>
        /// Fixed widths add to 400: 1+1+7+2+15+20+30+3+15+6+294+6. The bank number fills 3
        /// characters and PINE fills 15.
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
            ret.Append(FuncoesHelper.FormataCampo(boleto.NumeroBanco.ToString(), 3, " ", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo("PINE", 15, " ", AlinhametoValor.Esquerda));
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

                // A positive abatement adds a second detail built with abatimento true, so only
                // its abatement field and sequence number differ from the first.
                if (boleto.ValorAbatimento > 0)
                    ret.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));

                // Needs both a non-blank NFeID and a Modelo of exactly 55.
                if (!string.IsNullOrWhiteSpace(boleto.NFeID) && boleto.Modelo == "55")
                    ret.AppendLine(GerarRegistroNotaFiscal(boleto, ref sequencial));
            }

            return ret.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder ret = new StringBuilder();
            sequencial++;

            ret.Append("1");
            // Type code comes from the client document length: up to 11 gives 01, and null or
            // longer gives 02.
            ret.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            ret.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            ret.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, " ", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));

            // Cedente-issued boletos send NossoNumero zero-filled to 11, and bank-issued ones send
            // 11 zeros. Any other Emitente value appends nothing here.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    ret.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 11, "0", AlinhametoValor.Direita));
                    break;
                case Emitente.Banco:
                    ret.Append(FuncoesHelper.FormataCampo("0", 11, "0", AlinhametoValor.Direita));
                    break;
            }

            ret.Append(FuncoesHelper.FormataCampo(" ", 13, " ", AlinhametoValor.Direita));
            ret.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));

            // With a fine, code 2 is followed by Multa times 10000 in 13 digits, so 2.5 becomes
            // 0000000025000, then 01. Otherwise the zeros keep the same 16 positions.
            if (boleto.Multa > 0)
            {
                ret.Append("2");
                ret.AppendFormat("{0:0000000000000}", boleto.Multa * 10000);
                ret.AppendFormat("{0:00}", 1);
            }
            else
            {
                ret.Append("0");
                ret.Append("0000000000000");
                ret.Append("00");
            }

            ret.Append(FuncoesHelper.FormataCampo("", 2, " ", AlinhametoValor.Direita));
            ret.Append("D");
            ret.Append("01");
            ret.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
            ret.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            ret.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            ret.Append("643");
            ret.Append("00000");
            ret.Append("01");
            ret.Append("N");
            ret.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);

            // Protest sends 06 plus the day count in two digits, otherwise four zeros. The day
            // count is written again near the end whether or not Protesto is set.
            if (boleto.Protesto)
            {
                ret.Append("06");
                ret.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                ret.Append("00");
                ret.Append("00");
            }

            // JurosMora is a percentage of Valor, rounded to cents: Valor 1000 with JurosMora 1
            // gives 10.00, written 0000000001000.
            decimal jurosMora = ConversorHelper.Round(boleto.Valor * boleto.JurosMora / 100, 2);
            ret.AppendFormat("{0:0000000000000}", jurosMora * 100);
            ret.Append("000000");
            ret.Append("0000000000000");
            ret.Append("0000000000000");

            // Only the second detail from GerarDetalhe carries the abatement in cents, and the
            // first writes zeros here.
            if (abatimento)
                ret.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);
            else
                ret.Append("0000000000000");

            // Same sacado rule as above: up to 11 characters gives 01, and null gives 02.
            ret.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Joined and trimmed so absent number or complement leaves no edge spaces before the
            // 40-wide fill.
            ret.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda).ToUpper());
            // CEP keeps only its digits, with zero fill to 8.
            ret.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda).ToUpper());
            ret.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            ret.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            ret.Append("0");
            ret.AppendFormat("{0:000000}", sequencial);

            return ret.ToString();
        }

        /// <summary>
        /// Type-4 invoice record whose widths 1+15+13+8+44+313+6 add to 400. The emission date has
        /// a four-digit year.
        /// </summary>
        private string GerarRegistroNotaFiscal(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder ret = new StringBuilder();
            sequencial++;

            ret.Append("4");
            ret.Append(FuncoesHelper.FormataCampo(boleto.NumeroNota.ToString(), 15, " ", AlinhametoValor.Direita));
            // Rounded to two places and then scaled: 10.456 becomes 10.46 and then 1046.
            ret.AppendFormat("{0:0000000000000}", ConversorHelper.Round(boleto.ValorContabilNota, 2) * 100);
            ret.AppendFormat("{0:ddMMyyyy}", boleto.DataEmissaoNota);
            ret.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, "0", AlinhametoValor.Esquerda));
            ret.Append(FuncoesHelper.FormataCampo(" ", 313, " ", AlinhametoValor.Esquerda));
            ret.AppendFormat("{0:000000}", sequencial);

            return ret.ToString();
        }

        /// <summary>
        /// Trailer widths are 1+393+6 = 400, and its sequence is the last number handed out.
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
