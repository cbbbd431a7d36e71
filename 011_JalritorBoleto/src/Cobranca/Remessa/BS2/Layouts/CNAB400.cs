/*
 * Builds a CNAB 400 remittance file carrying bank number 218 from an MV_RemessaBoleto. Gerar names
 * the file by TipoArquivo, GerarRemessa assembles the header, one detail per boleto and the
 * trailer, and the result is optionally written to disk. A sequencial counter passed by reference
 * numbers the records from 1 in the last six digits of each line. Each boleto gives exactly one
 * detail record, which carries its abatimento value. Only the first boleto feeds the header.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.BS2.Layouts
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
            MV_Arquivo mv_arquivo = new MV_Arquivo();
            try
            {
                // Only the first boleto is used, for the Finnet name and the header. An empty
                // Boletos list leaves it null, so building the header throws, and the catch below
                // rewraps that exception.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Example: SequenciaArquivo 7 gives BS2, the date as ddMMyy, then 07.REM.
                        // From 100 upward the sequence takes three or more digits and the name
                        // grows.
                        mv_arquivo.Nome = string.Format("BS2{0:ddMMyy}{1:00}.REM", DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        mv_arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        mv_arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                                                        boleto.NumeroBancoNomenclaturaFinnet,
                                                        boleto.ContaCedenteNomenclaturaFinnet,
                                                        DateTime.Now,
                                                        _remessaBoleto.SequencialCobrancaFinnet);
                        mv_arquivo.Extensao = Extencion.REM;
                        break;
                }                
                mv_arquivo.Conteudo = this.GerarRemessa(boleto);
                if (_remessaBoleto.GravarArquivo)
                    mv_arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(mv_arquivo.Conteudo, mv_arquivo.Nome, mv_arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception, keeping the message and the original as
                // InnerException.
                throw new Exception(ex.Message, ex);
            }
            return mv_arquivo;
        }

        /// <summary>
        /// Each detail already ends in a line break, so only the header and trailer need
        /// AppendLine. The trailer has a fixed width here, since this layout writes no NFe key.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder linhas = new StringBuilder();
            int sequencial = 0;
            linhas.AppendLine(GerarHeader(boleto, ref sequencial));
            linhas.Append(GerarDetalhe(ref sequencial));
            linhas.AppendLine(GerarTrailer(ref sequencial));
            return linhas.ToString();
        }

        /// <summary>
        /// The fields sum to 400 positions if the helper fills each to the width asked:
        /// 1+1+7+2+15+14+6+30+3+15+8+9+8+3+164+3+100+5+6.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder header = new StringBuilder();
            sequencial++;
            header.Append("0");
            header.Append("1");
            header.Append("REMESSA");
            header.Append("01");
            header.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));
            // Joins Agencia, a literal 00, Conta and DigitoConta, and fits the result into 14
            // positions with zero fill.
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia + "00" + boleto.Conta + boleto.DigitoConta, 14, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            header.Append("218");
            header.Append(FuncoesHelper.FormataCampo("BS2", 15, " ", AlinhametoValor.Esquerda));
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            header.Append("000000000");
            header.Append("00000000");
            header.Append("006");
            header.Append(FuncoesHelper.FormataCampo(" ", 164, " ", AlinhametoValor.Direita));
            header.Append("006");
            header.Append(FuncoesHelper.FormataCampo(" ", 100, " ", AlinhametoValor.Direita));
            // Writes the file sequence in five digits, then the record number 000001, because
            // sequencial was just raised from 0.
            header.AppendFormat("{0:00000}", _remessaBoleto.SequenciaArquivo);
            header.AppendFormat("{0:000000}", sequencial);
            return header.ToString();
        }

        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(this.GerarDetalheBoleto(boleto, ref sequencial));
            }
            return detalhe.ToString();
        }

        private string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial++;

            detalhe.Append("1");
            detalhe.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 5, " ", AlinhametoValor.Direita));

            // The document type follows the raw length: 11 characters gives 1 and 14 gives 2.
            // Anything else, including null or a value with punctuation, writes 0 and fourteen
            // zeros.
            if (boleto.Aval_CPFCNPJ?.Length == 11)
            {
                detalhe.Append("1"); // CPF
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            }
            else if (boleto.Aval_CPFCNPJ?.Length == 14)
            {
                detalhe.Append("2"); // CNPJ
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            }
            else
            {
                detalhe.Append("0"); // Nao tem
                detalhe.Append("00000000000000");
            }

            detalhe.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 11, "0", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo("00" + boleto.Conta + boleto.DigitoConta, 10, " ", AlinhametoValor.Direita));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));

            if (boleto.Multa > 0)
            {
                detalhe.Append("2"); // Percentual
                detalhe.Append("000000000000");//Valor 
                // Multa times 100 in four digits, so 2 becomes 0200. A value of 100 or more takes
                // extra digits and lengthens the record.
                detalhe.AppendFormat("{0:0000}", (boleto.Multa * 100));
            }
            else
            {
                detalhe.Append("0"); // Nao tem
                detalhe.Append("000000000000");//Valor 
                detalhe.Append("0000");
            }
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 2, "0", AlinhametoValor.Direita));
            detalhe.Append("01");//Cod Ocorrência - Remessa
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Direita));
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Value in cents across 13 digits: 150.75 gives 0000000015075. The due date before it
            // takes eight digits.
            detalhe.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 5, " ", AlinhametoValor.Direita));
            detalhe.Append("N");
            detalhe.Append("9");

            // A blank Aceite is set to N on the caller's boleto itself, so the caller sees that
            // change after generation.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))// Aceite
                boleto.Aceite = "N";
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aceite, 1, " ", AlinhametoValor.Direita));

            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 2, " ", AlinhametoValor.Direita));

            detalhe.Append("0");
            // Interest amount in cents across 12 digits: Valor 1000 with JurosMora 1 rounds to
            // 10.00 and is written as 000000001000.
            detalhe.AppendFormat("{0:000000000000}", (Evvavex.Util.ConversorHelper.Round(((boleto.Valor * boleto.JurosMora) / 100), 2)) * 100);
            detalhe.Append("00000000");
            detalhe.Append("0000000000000");
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 11, " ", AlinhametoValor.Direita));
            // The abatimento value always goes in this record, written as zeros when it is 0,
            // because no separate record is produced.
            detalhe.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);

            // A blank document writes 00 and fourteen zeros. Otherwise, up to 11 characters gives
            // 01 and longer gives 02.
            if (!string.IsNullOrWhiteSpace(boleto.Cli_CPFCNPJ))
            {
                detalhe.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");// Identificacao pagador
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            }
            else
            {
                detalhe.Append("00");// Identificacao pagador
                detalhe.Append("00000000000000");//CPF invalido
            }
            
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda));// Endereco pagador
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 12, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Mensagem, 40, " ", AlinhametoValor.Esquerda));//Mensagem
            // Protest days are padded to two digits with zeros on the left; without Protesto the
            // field is 00.
            if (boleto.Protesto)
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDiasProtesto.ToString(), 2, "0", AlinhametoValor.Direita));
            else
                detalhe.Append("00");
            detalhe.Append("0");
            detalhe.AppendFormat("{0:000000}", sequencial);
            return detalhe.ToString();
        }

        /// <summary>
        /// 1 + 393 + 6 gives a 400-position trailer whose number is the total record count, for
        /// example 4 for a header, two details and the trailer.
        /// </summary>
        private string GerarTrailer(ref int sequencial)
        {
            StringBuilder trailer = new StringBuilder();
            sequencial++;
            trailer.Append("9");
            trailer.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            trailer.AppendFormat("{0:000000}", sequencial);
            return trailer.ToString();
        }
    }
}
