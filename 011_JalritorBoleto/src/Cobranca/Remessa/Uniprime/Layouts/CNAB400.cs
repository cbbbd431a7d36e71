/*
 * Renders the request's boletos as a fixed-width CNAB 400 remittance. Gerar names the file from
 * TipoArquivo and the first boleto, GerarRemessa joins a header, one detail record per boleto and
 * a trailer, and the text is optionally written to disk. A sequence counter is passed by reference
 * through the builders: the header takes 1, the details the following numbers and the trailer the
 * last.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Uniprime.Layouts
{
    internal class CNAB400
    {
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivoRemessa = new MV_Arquivo();

            try
            {
                // An empty Boletos list leaves boleto null, so the header or the Finnet name
                // throws, and the catch rethrows a plain Exception with the same message.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // On 5 March this gives CB0503AB.CRM; a TipoArquivo other than these two
                        // leaves Nome and Extensao unset.
                        arquivoRemessa.Nome = $"CB{DateTime.Now.ToString("ddMM")}AB.CRM";
                        arquivoRemessa.Extensao = Extencion.CRM;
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
            remessa.AppendLine(GerarTrailer(ref sequencial));

            return remessa.ToString();

        }

        /// <summary>
        /// The header comes to 400 characters when each FormataCampo result has its given width:
        /// CodigoCedente zero-filled to 20, the uppercased Emi_RazaoSocial, bank code 099, today's
        /// ddMMyy date, the seven-digit file sequence and sequencial, which is 1 here.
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
            linha.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita));
            linha.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            linha.Append("099");
            linha.Append(FuncoesHelper.FormataCampo("UNIPRIME", 15, " ", AlinhametoValor.Esquerda));
            linha.Append(string.Format("{0:ddMMyy}", DateTime.Now));
            linha.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            linha.Append("MX");
            linha.Append(string.Format("{0:0000000}", _remessaBoleto.SequenciaArquivo));
            linha.Append(FuncoesHelper.FormataCampo(" ", 277, " ", AlinhametoValor.Esquerda));
            linha.Append(string.Format("{0:000000}", sequencial));

            return linha.ToString();
        }
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder oRetorno = new StringBuilder();
            // One builder is reused for every boleto and cleared at the start of each pass, so no
            // text carries over between records.
            StringBuilder linha = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                sequencial++;

                linha.Clear();
                linha.Append("1");
                linha.Append(FuncoesHelper.FormataCampo("0", 19, "0", AlinhametoValor.Esquerda));
                linha.Append("0");
                linha.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita));
                linha.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
                linha.Append(FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita));
                linha.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
                // NumeroDocumento fills this 25-character field and is written again later in a
                // 10-character field.
                linha.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
                linha.Append("000");

                // Flag 2 is followed by Multa times 100 in four digits, so a Multa of 2 writes
                // 20200; otherwise 00000.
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

                // Cedente writes NossoNumero and ends with 2; Banco writes zeros and ends with 1.
                // Both take 23 characters, and any other Emitente writes nothing here.
                switch (boleto.Emitente)
                {
                    case Emitente.Cedente:
                        linha.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
                        linha.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
                        linha.Append("2");
                        break;
                    case Emitente.Banco:
                        linha.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Direita));
                        linha.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
                        linha.Append("1");
                        break;
                }

                linha.Append("N");
                linha.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));
                linha.Append(" ");
                linha.Append(" ");
                linha.Append("  ");
                linha.Append("01");
                linha.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));
                linha.Append(string.Format("{0:ddMMyy}", boleto.DataVencimento));
                linha.Append(string.Format("{0:0000000000000}", boleto.Valor * 100));
                linha.Append("000");
                linha.Append("00000");
                linha.Append("01");

                // A blank Aceite is replaced with N on the boleto itself. The value is appended as
                // it is, so the record keeps 400 positions only when Aceite is one character.
                if (string.IsNullOrWhiteSpace(boleto.Aceite))
                    boleto.Aceite = "N";

                linha.Append(boleto.Aceite);
                linha.Append(string.Format("{0:ddMMyy}", boleto.DataDocumento));

                // With Protesto set, the code and the day count take two digits each, so code 1
                // with 5 days writes 0105; otherwise four zeros.
                if (boleto.Protesto)
                {
                    linha.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 2, "0", AlinhametoValor.Direita));
                    linha.Append(string.Format("{0:00}", boleto.NumeroDiasProtesto));
                }
                else
                {
                    linha.Append("0000");
                }

                // Written even when JurosMora is 0: Valor 1000 with JurosMora 3 gives 1000 times 3
                // / 100 = 30, divided by 30 = 1, times 100 = 100, shown as 0000000000100.
                linha.Append(string.Format("{0:0000000000000}", boleto.Valor * boleto.JurosMora / 100 / 30 * 100));

                // Any positive DescontoPontualidadeValor writes the due date and the amount in
                // cents; otherwise 19 zeros.
                if (boleto.DescontoPontualidadeValor > 0)
                {
                    linha.Append(string.Format("{0:ddMMyy}", boleto.DataVencimento));
                    linha.Append(string.Format("{0:0000000000000}", boleto.DescontoPontualidadeValor * 100));
                }
                else
                {
                    linha.Append("000000");
                    linha.Append("0000000000000");
                }

                linha.Append("0000000000000");

                // The abatimento amount sits in this same record; no separate record is produced
                // for it.
                if (boleto.ValorAbatimento > 0)
                    linha.Append(string.Format("{0:0000000000000}", boleto.ValorAbatimento * 100));
                else
                    linha.Append("0000000000000");

                // The length is taken from Cli_CPFCNPJ as given, not reduced to digits. Up to 11
                // characters gives 01; longer values, or null, give 02.
                linha.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
                linha.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
                linha.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
                linha.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
                linha.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));
                linha.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Direita));
                // Cli_Bairro, Cli_Cidade and Cli_Estado take 20, 38 and 2 characters, which brings
                // the record to 394 before the six-digit sequence.
                linha.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 20, " ", AlinhametoValor.Esquerda));
                linha.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 38, " ", AlinhametoValor.Esquerda));
                linha.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
                linha.Append(string.Format("{0:000000}", sequencial));

                oRetorno.AppendLine(linha.ToString());
            }
            return oRetorno.ToString();
        }

        /// <summary>
        /// Type 9, 393 blanks and the final sequence number, which equals the total record count
        /// including header and trailer.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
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
