/*
 * Builds a Caixa CNAB 240 remittance. The file holds a file header, one lot header, three detail
 * segments (P, Q, R) per boleto, a lot trailer and a file trailer, each ending with a newline.
 * Gerar names the file by TipoArquivo, has GerarRemessa assemble the text, and optionally saves it
 * to disk. Two counters go through the writers by ref. sequencial numbers only the detail
 * segments. quantidadeRegistros also counts both headers and feeds the lot trailer, while the file
 * trailer derives its total from sequencial plus four. Bank and emitter fields in the headers and
 * trailers come from the first boleto.
 */
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Caixa.Layouts
{
    internal class CNAB240_SIGCB
    {
        /// <summary>
        /// Gerar and all record writers read Boletos, SequenciaArquivo and the flags from this
        /// request.
        /// </summary>
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB240_SIGCB(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                // An empty Boletos list makes this null, so the Finnet name or the header's boleto
                // reads throw, and the catch rewraps the error.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // A Sistema name is MesArquivo()'s text, then the two-digit day, then the
                        // sequence in four digits, with extension CRM. Finnet uses the COB pattern
                        // with REM. Any other TipoArquivo leaves both unset.
                        arquivo.Nome = String.Format("{0}{1:dd}{2:0000}.CRM", FuncoesHelper.MesArquivo(), DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivo.Nome = String.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                // The file is written only when GravarArquivo is set, and Diretorio takes the path
                // the helper returns.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Errors are rethrown as a plain Exception with the same message, and the original
                // is kept as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            // Trace for two boletos: the segments are numbered 1 to 6, quantidadeRegistros ends at
            // 8 (two headers plus six segments) for the lot trailer, and the file trailer writes 6
            // + 4 = 10.
            int sequencial = 0;
            int quantidadeRegistros = 0;

            sb.AppendLine(GerarHeader(boleto, ref quantidadeRegistros));
            sb.AppendLine(GerarHeaderLote(boleto, ref quantidadeRegistros));
            // Append is used because every segment line already ends with a newline.
            sb.Append(GerarDetalhe(ref sequencial, ref quantidadeRegistros));
            // Both trailers take their counts by value and change neither counter.
            sb.AppendLine(GerarTrailerLote(boleto, quantidadeRegistros));
            sb.AppendLine(GerarTrailer(boleto, sequencial));

            return sb.ToString();
        }

        private string GerarHeader(MV_Boleto boleto, ref int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();

            // NumeroBanco is padded to three digits. Lot "0000" and record type "0" then mark this
            // line as the file header.
            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0000");
            sb.Append("0");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // An emitter document of up to 11 characters is flagged "1" and anything longer "2". A
            // null Emi_CNPJ fails the lifted comparison and also gives "2".
            if (boleto.Emi_CNPJ?.Length <= 11)
                sb.Append("1");
            else
                sb.Append("2");
            // The field widths of this header add up to 240 columns.
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo("0", 20, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 7, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 7, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo("CAIXA ECONOMICA FEDERAL", 30, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            sb.Append("1");
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sb.AppendFormat("{0:HHmmss}", DateTime.Now);
            sb.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            // This version code, the lot header's layout code and its convenio field all depend on
            // whether Convenio has exactly seven characters. A null Convenio counts as not seven.
            if (boleto.Convenio?.Length == 7)
                sb.Append("107");
            else
                sb.Append("050");
            sb.Append("00000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
            sb.Append("REMESSA-PRODUCAO    ");
            sb.Append(FuncoesHelper.FormataCampo(" ", 29, " ", AlinhametoValor.Direita));

            // The headers raise quantidadeRegistros but never sequencial, so segment numbering
            // starts at 1.
            quantidadeRegistros++;

            return sb.ToString();
        }

        private string GerarHeaderLote(MV_Boleto boleto, ref int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            // The lot number is fixed at "0001" because only one lot is written. The file trailer
            // also reports a single lot.
            sb.Append("0001");
            sb.Append("1");
            sb.Append("R");
            sb.Append("01");
            sb.Append("00");
            if (boleto.Convenio?.Length == 7)
                sb.Append("067");
            else
                sb.Append("030");
            sb.Append(" ");
            if (boleto.Emi_CNPJ?.Length <= 11)
                sb.Append("1");
            else
                sb.Append("2");
            // This lot header's widths add up to 240, with the document in 15 columns here against
            // 14 in the file header.
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 7, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            // A seven-character Convenio zero-fills this 6-column field; any other Convenio is
            // placed in it.
            if (boleto.Convenio?.Length == 7)
                sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita));
            else
                sb.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 6, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo("0", 7, "0", AlinhametoValor.Esquerda));
            sb.Append("0");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));
            sb.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            sb.Append("00000000");
            sb.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            quantidadeRegistros++;

            return sb.ToString();
        }

        private string GerarDetalhe(ref int sequencial, ref int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();

            // Each boleto writes P, Q and R in that order through the same counters, so its three
            // segments carry consecutive numbers.
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial, ref quantidadeRegistros));
                sb.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial, ref quantidadeRegistros));
                sb.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial, ref quantidadeRegistros));
            }

            return sb.ToString();
        }

        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial, ref int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();

            // The segment number goes into five digits, which holds up to 99999 segments, or 33333
            // boletos, before the record widens.
            sequencial = sequencial + 1;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("P");
            sb.Append(" "); //CNAB
            sb.Append("01"); //Movimento
            sb.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            sb.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 7, "0", AlinhametoValor.Esquerda));
            sb.Append("0000000");
            sb.Append("000");
            // Carteira is appended as is. The other fields of segment P add up to 237 columns, so
            // the record reaches 240 only with a two-character Carteira and a one-character
            // Aceite.
            sb.Append(boleto.Carteira);
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.Substring(boleto.NossoNumero, 2), 15, "0", AlinhametoValor.Direita));
            sb.Append("1"); //Cobrança Simples
            sb.Append("1"); //Forma de cadastramento
            sb.Append("2");  //Tipo de documento

            // An Emitente other than Cedente or Banco writes nothing here, which shortens the
            // record by two columns.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    sb.Append("2");
                    sb.Append("0");
                    break;

                case Emitente.Banco:
                    sb.Append("1");
                    sb.Append("1");
                    break;
            }

            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 11, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Direita));
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // Valor goes out in cents in 15 digits, so 1234.56 becomes "000000000123456".
            sb.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            sb.Append("00000"); //Agencia cobradora ou zero
            sb.Append("0");
            sb.Append("02");
            // A blank Aceite is set to "N" on the boleto itself, which also keeps this field one
            // column wide.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            sb.Append(boleto.Aceite);
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            // Codes 1 and 2 date the interest from the day after the due date. A code outside 0 to
            // 3 writes nothing and drops 24 columns.
            switch (boleto.CodigoJurosMora)
            {
                case 1:
                    sb.Append("1");
                    sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
                    // Code 1 treats JurosMora as a percentage and writes the amount, e.g. 1000.00
                    // at 2 becomes 20.00; the slip keeps its percentage.
                    var jurosMoraValor = boleto.Valor * boleto.JurosMora / 100;
                    jurosMoraValor = Evvavex.Util.ConversorHelper.Round(jurosMoraValor, 2);
                    sb.AppendFormat("{0:000000000000000}", jurosMoraValor * 100);
                    break;

                case 2:
                    sb.Append("2");
                    sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
                    // Code 2 treats JurosMora as an amount, rounds it to cents and stores it back
                    // on the boleto before writing. For example, 1.234 becomes 1.23 and is written
                    // as 123.
                    boleto.JurosMora = Evvavex.Util.ConversorHelper.Round(boleto.JurosMora, 2);
                    sb.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
                    break;

                case 0:
                case 3:
                    sb.Append("3");
                    sb.Append("00000000"); //Sem mora
                    sb.Append("000000000000000");
                    break;
            }

            sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            // Any positive code writes the due date as the discount limit. A code outside 1 to 5
            // then writes that date with no value, leaving 15 columns out.
            if (boleto.CodigoDesconto > 0)
            {
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;

                    case 2:
                        // Code 2 writes the percentage scaled by 100, so 2.5 becomes 250.
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;

                    case 3:
                    case 4:
                        // Codes 3 and 4 turn a monthly percentage into a daily amount. Valor
                        // 900.00 at DescontoAntecipacao 3 gives 27.00, divided by 30 gives 0.90,
                        // which is written as 90.
                        sb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(boleto.Valor * boleto.DescontoAntecipacao / 100 / 30, 2) * 100);
                        break;

                    case 5:
                        // Code 5 reads DescontoAntecipacao as a monthly amount, so 60.00 divided
                        // by 30 gives 2.00, which is written as 200.
                        sb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100);
                        break;
                }
            }
            else
            {
                sb.Append("00000000");
                sb.Append("000000000000000");
            }
            sb.Append("000000000000000"); //Valor IOF (para seguradoras)
            // Rounding to cents first means the scaled value has no fraction left for the format
            // to round.
            sb.AppendFormat("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(boleto.ValorAbatimento, 2) * 100); //Valor do Abatimento
            // NumeroDocumento appears a second time here in 25 columns, after its earlier
            // 11-column field.
            sb.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));  //Seu Número
            // Both branches fill seven columns. With protest, the code and days come from the
            // boleto and are followed by a fixed tail; without protest the whole block is fixed.
            if (boleto.Protesto)
            {
                sb.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));  //Codigo para Protesto
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);  //Prazo para Protesto
                sb.Append("2");
                sb.Append("000");
            }
            else
            {
                sb.Append("3");
                sb.Append("00");
                sb.Append("1");
                sb.Append("060");
            }

            sb.Append("09"); // Moeda - 09 Real
            sb.Append("0000000000"); //Numero do contrato da operacao de credito
            sb.Append(" ");

            quantidadeRegistros++;
            return sb.ToString();
        }

        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial, ref int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();

            sequencial = sequencial + 1;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("Q");
            sb.Append(" ");
            sb.Append("01");
            // The payer flag follows the header rule: up to 11 characters gives "1", and a longer
            // or null document gives "2".
            if (boleto.Cli_CPFCNPJ?.Length <= 11)
                sb.Append("1");
            else
                sb.Append("2");
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));

            // The payer's name, address, district and city lose their accents and are uppercased.
            // The state keeps its case.
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(boleto.Cli_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim()), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(boleto.Cli_Bairro), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(boleto.Cli_Cidade), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            sb.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));
            // The guarantor block is filled only when a guarantor name is present, and that name
            // is not uppercased. Without one, "0", 15 zeros and 40 blanks keep the same 56
            // columns.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                if (boleto.Aval_CPFCNPJ?.Length <= 11)
                    sb.Append("1");
                else
                    sb.Append("2");
                sb.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                sb.Append(FuncoesHelper.FormataCampo(Evvavex.Util.TextoHelper.RemoveAcentos(boleto.Aval_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                sb.Append("0");
                sb.Append("000000000000000");
                sb.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }

            // Segment Q's widths add up to 240.
            sb.Append(FuncoesHelper.FormataCampo(" ", 31, " ", AlinhametoValor.Direita));

            quantidadeRegistros++;

            return sb.ToString();
        }

        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial, ref int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();

            sequencial = sequencial + 1;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("3");
            sb.AppendFormat("{0:00000}", sequencial);
            sb.Append("R");
            sb.Append(" ");
            sb.Append("01");
            sb.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));
            // A positive Multa writes code "2" with the day after the due date. Otherwise "0" and
            // a zeroed date are written.
            if (boleto.Multa > 0)
            {
                sb.Append("2");
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
            }
            else
            {
                sb.Append("0");
                sb.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Esquerda));
            }
            // Multa is scaled to cents in both branches, so zero gives all zeros and 2.00 gives
            // 200. Segment R's widths add up to 240.
            sb.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            sb.Append(FuncoesHelper.FormataCampo(" ", 151, " ", AlinhametoValor.Esquerda));

            quantidadeRegistros++;

            return sb.ToString();
        }

        private string GerarTrailerLote(MV_Boleto boleto, int quantidadeRegistros)
        {
            StringBuilder sb = new StringBuilder();
            // The values of all boletos are summed and rounded: 100.10 plus 50.25 gives 150.35,
            // which is written as 15035 in 17 digits.
            decimal somaValor = Evvavex.Util.ConversorHelper.Round(_remessaBoleto.Boletos.Sum(x => x.Valor), 2);

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("0001");
            sb.Append("5");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // This count covers the file header, the lot header and every segment, but no trailer.
            sb.AppendFormat("{0:000000}", quantidadeRegistros);
            // This is the number of boletos, not of segments.
            sb.AppendFormat("{0:000000}", _remessaBoleto.Boletos.Count);
            sb.AppendFormat("{0:00000000000000000}", somaValor * 100);
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 148, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }

        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("9999");
            sb.Append("9");
            sb.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            sb.Append("000001"); //Quantidade de lotes
            // Four is added for the file header, lot header, lot trailer and file trailer. With
            // two boletos the total is 6 + 4 = 10.
            sb.AppendFormat("{0:000000}", sequencial + 4);
            sb.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda));
            sb.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }
    }
}
