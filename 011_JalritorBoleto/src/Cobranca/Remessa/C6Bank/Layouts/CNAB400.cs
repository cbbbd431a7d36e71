/*
 * Builds a C6Bank CNAB 400 remittance text and can also save it to disk. Gerar names the file and
 * hands off to GerarRemessa, which writes one header, one detail record per boleto in Boletos
 * order, and one trailer, each ending with a newline. A single record counter goes by ref through
 * GerarHeader, GerarDetalheBoleto and GerarTrailer, and each writer increments it before stamping
 * its own number. With three boletos the records are numbered 1, 2 to 4, and 5. Header and
 * file-name data come from the first boleto only.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.C6Bank.Layouts
{
    internal class CNAB400
    {
        /// <summary>
        /// Gerar and every record writer read Boletos, SequenciaArquivo and the flags from this
        /// request.
        /// </summary>
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                // With an empty Boletos list this is null, so the Finnet name or the header's
                // boleto reads throw, and the catch below rewraps the error.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name is "C6Bank", then day, month and two-digit year, then the
                        // sequence in two digits (7 becomes "07"), then ".REM". A sequence above
                        // 99 widens the name. A TipoArquivo outside these two cases leaves Nome
                        // and Extensao unset.
                        arquivo.Nome = String.Format("C6Bank{0:ddMMyy}{1:00}.REM", DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivo.Nome = String.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                // The text is saved only when GravarArquivo is set, and Diretorio takes the
                // helper's return value. Otherwise Diretorio keeps its constructed value.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Every failure comes out as a plain Exception with the same message, and the
                // original is kept as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            int sequencial = 0;

            // The detail block uses Append rather than AppendLine because GerarDetalhe already
            // ends every record with a newline. AppendLine there would insert a blank line before
            // the trailer.
            sb.AppendLine(GerarHeader(boleto, ref sequencial));
            sb.Append(GerarDetalhe(ref sequencial));
            sb.AppendLine(GerarTrailer(ref sequencial));

            return sb.ToString();
        }

        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            // The counter starts at 0 in GerarRemessa, so the header is always record 1.
            sequencial = sequencial + 1;

            sb.Append("0");         //Identificação do registro - fixo: “0”
            sb.Append("1");         //Código do arquivo - fixo: “1” (REMESSA)
            sb.Append("REMESSA");   //Nome por extenso do serviço de cobrança: fixo “REMESSA”
            sb.Append("01");        //Trata-se do serviço de cobrança: “01” (COBRANÇA)
            sb.Append("COBRANCA");  //Nome por extenso do serviço de cobrança: fixo “COBRANCA”
            // The header's field widths add up to 400 columns, the same as the trailer's 1 + 393 +
            // 6.
            sb.Append(FuncoesHelper.FormataCampo(" ", 7, " ", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 12, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //Nome do cedente por extenso
            sb.Append("336");
            sb.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:ddMMyy}", DateTime.Now);
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 266, " ", AlinhametoValor.Esquerda));
            // The 8-digit file sequence and the 6-digit record number close the header.
            sb.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            sb.AppendFormat("{0:000000}", sequencial);

            return sb.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            // Each detail gets the shared counter, so its numbering continues straight after the
            // header.
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, false));
            }

            return sb.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            sequencial = sequencial + 1;

            StringBuilder sb = new StringBuilder();

            sb.Append("1"); //Fixo
            sb.Append("02"); //Pessoa Jurídica
            // Emi_CNPJ is appended without padding. All the other fields of this record add up to
            // 386 columns, so the record reaches 400 only when Emi_CNPJ is exactly 14 characters.
            sb.Append(boleto.Emi_CNPJ);
            sb.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            // A Carteira of "20" fills this three-column field with a fixed code; any other value
            // leaves it blank.
            if (boleto.Carteira == "20")
                sb.Append("336");
            else
                sb.Append("   ");
            sb.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 2, "0", AlinhametoValor.Direita));
            sb.Append("01"); //Tipo de Ocorrencia
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Amounts are written in cents with no decimal point. A Valor of 1234.56 becomes
            // 123456, padded to "0000000123456".
            sb.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            sb.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            sb.Append("01"); //Espécie do título
            // The "N" default is written back onto the boleto, so the caller's object keeps it
            // after generation.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N"; //N - Não aceito
            sb.Append(FuncoesHelper.FormataCampo(boleto.Aceite, 1, " ", AlinhametoValor.Direita));
            sb.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);
            sb.Append("00"); //Instrução 1
            sb.Append("00"); //Instrução 2
            // JurosMora is read as a percentage of Valor and rounded to cents. For example,
            // 1000.00 at 2 gives 20.00, which is written as 2000.
            sb.AppendFormat("{0:0000000000000}", Evvavex.Util.ConversorHelper.Round(boleto.Valor * boleto.JurosMora / 100, 2) * 100);
            sb.Append("000000"); //Não tem deconto
            sb.Append("0000000000000");
            sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            sb.Append(FuncoesHelper.FormataCampo(" ", 7, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);
            // A document of up to 11 characters is flagged "01" and a longer one "02". A null
            // Cli_CPFCNPJ makes the lifted comparison false, so it also gets "02".
            sb.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // The parts are joined with single spaces and trimmed, so "Rua A" with an empty number
            // and complement stays "Rua A". An empty middle part still leaves a double space.
            sb.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda).ToUpper());
            // The postal code is cut down to digits before it is fitted into 8 columns.
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            // Both branches fill three columns: a flag plus a two-digit Multa, or "0" and "00"
            // when Multa is zero or negative.
            if (boleto.Multa > 0)
            {
                sb.Append("2");
                sb.AppendFormat("{0:00}", boleto.Multa);
            }
            else
            {
                sb.Append("0");
                sb.Append("00");
            }
            sb.Append(" ");
            sb.AppendFormat("{0:ddMMyy}", boleto.DataVencimento);
            // Without Protesto the days field is "00" whatever NumeroDiasProtesto holds.
            if (boleto.Protesto)
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            else
                sb.Append("00");
            sb.Append(" ");
            sb.AppendFormat("{0:000000}", sequencial);

            return sb.ToString();
        }

        /// <summary>
        /// The trailer increments the counter last, so its number is the total record count, which
        /// is boletos plus two.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            //O Trailler de Arquivo de REMESSA é o último registro de um arquivo, e deve ser único em cada arquivo.

            //Posição Tam Descrição
            //001/001 001 Identificação do registro:“9”
            //002/393 393 Filler = brancos
            //394/006 006 Número sequencial de registro total (incrementado de 1 a cada registro)

            sequencial = sequencial + 1;

            StringBuilder sb = new StringBuilder();

            sb.Append("9");
            sb.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            sb.AppendFormat("{0:000000}", sequencial);

            return sb.ToString();
        }
    }
}
