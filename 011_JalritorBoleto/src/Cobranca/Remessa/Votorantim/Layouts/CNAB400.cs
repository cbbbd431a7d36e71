/*
 * Builds a Votorantim CNAB 400 remittance file from a batch of slips. Gerar names the file from
 * TipoArquivo, GerarRemessa puts together a header, one detail record per slip plus a fine record
 * when Multa is positive, and a trailer, and the text can then be written to disk. One counter
 * passed by ref numbers every record, including header and trailer, and each record ends with that
 * number in six digits. The name and header come from the first slip, so the batch must hold at
 * least one.
 */
using System;
using System.Text;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.Boleto.Cobranca.Remessa.Votorantim.Layouts
{
    class CNAB400
    {
        /// <summary>
        /// Batch given to the constructor; all builders read slips and settings from it.
        /// </summary>
        private Jalritor.Boleto.Cobranca.Entidades.MV_RemessaBoleto _remessaBoleto;
        internal CNAB400(Jalritor.Boleto.Cobranca.Entidades.MV_RemessaBoleto remessaBoleto)
        {
            this._remessaBoleto = remessaBoleto;
        }
        /// <summary>
        /// Sets the name, content and optional disk directory. Exceptions are rethrown as a plain
        /// Exception with the original as its inner exception.
        /// </summary>
        internal Boleto.Entidades.MV_Arquivo Gerar()
        {
            var arquivo = new Boleto.Entidades.MV_Arquivo();
            try
            {
                var boleto = this._remessaBoleto.Boletos.FirstOrDefault();
                switch (this._remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Sistema name includes the issuer's CNPJ as stored and the current time
                        // to the minute, so two runs in the same minute produce the same name.
                        arquivo.Nome = string.Format("CBBVBF_{0}_{1:ddMMyyyyHHmm}.REM", boleto.Emi_CNPJ, DateTime.Now);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        // Finnet name: bank number padded to three digits, the account
                        // nomenclature, the ddMMyy date and the Finnet sequence.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}.{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, this._remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    default:
                        break;
                }
                arquivo.Conteudo = GerarRemessa(boleto);
                if (this._remessaBoleto.GravarArquivo) arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }
        private string GerarRemessa(Entidades.MV_Boleto boleto)
        {
            var texto = new StringBuilder();
            // Numbers every record. Two slips, one of them with a fine, give header 1, detail 2,
            // fine 3, detail 4, trailer 5.
            var sequencial = 0;
            texto.AppendLine(this.GerarHeader(boleto, ref sequencial));
            // Append, because each detail line already ends with a line break.
            texto.Append(this.GerarDetalhe(ref sequencial));
            texto.AppendLine(this.GerarTrailer(ref sequencial));
            return texto.ToString();
        }
        #region Header
        /// <summary>
        /// Header record with sequence 1. Widths add up to 400 (1+1+7+2+15+20+30+3+20+6+284+5+6).
        /// </summary>
        private string GerarHeader(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.Append("0");
            texto.Append("1");
            texto.Append("REMESSA");
            texto.Append("01");
            texto.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            texto.Append("655");
            texto.Append(FuncoesHelper.FormataCampo("BANCO VOTORANTIM S/A", 20, " ", AlinhametoValor.Esquerda));
            texto.AppendFormat("{0:ddMMyy}", DateTime.Now);
            texto.Append(FuncoesHelper.FormataCampo(" ", 284, " ", AlinhametoValor.Esquerda));
            texto.Append("CL001");
            texto.AppendFormat("{0:000000}", sequencial);
            return texto.ToString();
        }
        #endregion
        #region Detalhe
        private string GerarDetalhe(ref int sequencial)
        {
            var texto = new StringBuilder();
            foreach (Entidades.MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                texto.AppendLine(this.GerarDetalheBoleto(boleto, ref sequencial));
                // The fine record comes right after its slip's detail and uses the next sequence
                // number; slips with zero Multa get none.
                if (boleto.Multa > 0) texto.AppendLine(this.GerarRegistroMulta(boleto, ref sequencial));
            }
            return texto.ToString();
        }
        /// <summary>
        /// One 400-character detail record per slip. This method also shortens NossoNumero and may
        /// set Aceite on the slip itself.
        /// </summary>
        private string GerarDetalheBoleto(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.Append("1");
            // A null CNPJ fails the lifted comparison and is typed 02.
            texto.Append(boleto.Emi_CNPJ?.Length <= 11 ? "01" : "02");
            texto.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo("0", 2, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 10, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));
            // NumeroDocumento is written twice: zero-filled and right-aligned in 25 characters,
            // then blank-filled in 10.
            texto.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, "0", AlinhametoValor.Direita));
            // NossoNumero is reassigned on the slip before writing, so the caller keeps the
            // shortened value.
            boleto.NossoNumero = TextoHelper.Substring(boleto.NossoNumero, 0, 10);
            texto.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 10, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo("48", 2, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Direita));
            texto.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Amount in cents, 13 digits; Valor 123.45 becomes 0000000012345.
            texto.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            texto.Append("655");
            texto.Append("00001");
            texto.Append("01");
            // A blank Aceite is stored back on the slip as N.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            texto.Append(boleto.Aceite);
            texto.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);
            // Only CodigoProtesto 1 selects 81; every other value, including 0, writes 84.
            if (boleto.CodigoProtesto == 1) texto.Append("81");
            else texto.Append("84");
            if (boleto.CodigoJurosMora == 1) texto.Append("00");
            else texto.Append("84");
            texto.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            // Interest amount is written only for code 1, in cents; other codes write zeros,
            // matching the 84 written above.
            if (boleto.CodigoJurosMora == 1) texto.AppendFormat("{0:0000000000000}", boleto.JurosMora * 100);
            else texto.Append("0000000000000");
            // Other discount codes write a zero date and a zero amount.
            if (boleto.CodigoDesconto == 1)   // valor fixo até a data informada
            {
                texto.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
                texto.AppendFormat("{0:0000000000000}", boleto.DescontoPontualidadeValor * 100);   // valor desconto
            }
            else
            {
                texto.Append("000000");
                texto.Append("0000000000000");
            }
            texto.Append("0000000000000");
            texto.Append("0000000000000");
            // Payer document type follows the same null-or-length rule as the issuer.
            texto.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Address is joined and trimmed as in the other layouts, fitted to 37 characters, then
            // followed by 3 blanks.
            texto.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 37, " ", AlinhametoValor.Esquerda).ToUpper());
            texto.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda));
            texto.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // The guarantor name is written as is, without uppercasing.
            texto.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            texto.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Days to protest are always written, whatever CodigoProtesto is.
            texto.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            texto.Append("0");
            texto.Append(FuncoesHelper.FormataCampo(" ", 17, " ", AlinhametoValor.Direita));
            texto.AppendFormat("{0:000000}", sequencial);
            return texto.ToString();
        }
        /// <summary>
        /// Fine record tied to the preceding detail. It writes the due date as ddMMyyyy and Multa
        /// in cents. Widths add up to 400 (1+1+8+13+1+1+12+1+12+1+2+341+6).
        /// </summary>
        private string GerarRegistroMulta(Entidades.MV_Boleto boleto, ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.Append("2");
            texto.Append("2");
            texto.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            texto.AppendFormat("{0:0000000000000}", boleto.Multa * 100);
            texto.Append(" ");
            texto.Append("0");
            texto.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            texto.Append("0");
            texto.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            texto.Append("0");
            texto.Append("00");
            texto.Append(FuncoesHelper.FormataCampo(" ", 341, " ", AlinhametoValor.Direita));
            texto.AppendFormat("{0:000000}", sequencial);
            return texto.ToString();
        }
        #endregion
        #region Trailler
        /// <summary>
        /// Trailer takes the last sequence number, which also equals the total record count. For
        /// example, two slips, one with a fine, give 000005. Widths add up to 400 (1+393+6).
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            var texto = new StringBuilder();
            sequencial += 1;
            texto.Append("9");
            texto.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            texto.AppendFormat("{0:000000}", sequencial);
            return texto.ToString();
        }
        #endregion
    }
}
