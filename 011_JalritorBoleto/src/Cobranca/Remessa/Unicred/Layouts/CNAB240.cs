/*
 * Builds a CNAB 240 remittance text for Unicred from an MV_RemessaBoleto and returns it in an
 * MV_Arquivo, naming the file by TipoArquivo and optionally saving it to disk. Gerar sets the name
 * and calls GerarRemessa, which writes, in this order, the file header, the lot header, three
 * detail records per slip (segments P, Q and R), the lot trailer and the file trailer. A counter
 * passed by ref through the segment builders numbers the detail records, and both trailers derive
 * their record counts from its final value. Bank, company and account data in the name, headers
 * and trailers come from the first slip in Boletos. Segment P also writes default codes back into
 * each slip.
 */
using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Unicred.Layouts
{
    /// <summary>
    /// Keeps only the request as state and reads DateTime.Now afresh wherever a date or time is
    /// written, so each call to Gerar produces a new file from the current contents of the request.
    /// </summary>
    internal class CNAB240
    {
        /// <summary>
        /// Read by the builders for Boletos, TipoArquivo, SequenciaArquivo, GravarArquivo and the
        /// Finnet sequence.
        /// </summary>
        private readonly MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            var arquivo = new MV_Arquivo();
            try
            {
                // Only this first slip feeds the file name, both headers and both trailers; every
                // slip in Boletos still gets its own detail records in GerarDetalhe.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name joins CodigoCedente formatted by FormataCampo to 10 characters
                        // with '0' fill, Cooperativa to 4 characters, the current date as ddMMyyyy
                        // and the fixed _01 suffix.
                        arquivo.Nome = string.Format("R240A_{0}_{1}_{2:ddMMyyyy}_01.REM", boleto.CodigoCedente.FormataCampo(10, "0", AlinhametoValor.Direita), boleto.Cooperativa.FormataCampo(4, "0", AlinhametoValor.Direita), DateTime.Now);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        // The Finnet name uses the slip's NumeroBancoNomenclaturaFinnet (three
                        // digits when it is a number), its ContaCedenteNomenclaturaFinnet, the
                        // date as ddMMyy and the request's SequencialCobrancaFinnet.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }
                // The content is built for every TipoArquivo; for a value not matched above, Nome
                // and Extensao stay as the new MV_Arquivo holds them.
                arquivo.Conteudo = GerarRemessa(boleto);
                // Saving happens only after the content is complete, and the path returned by
                // GravarArquivoDisco goes into Diretorio; when GravarArquivo is false Diretorio is
                // not set here.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Any failure in naming, building or saving is rethrown as a plain Exception with
                // the same message, with the original kept as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        /// <summary>
        /// Assembles the whole file text. The counter must pass through the detail step before the
        /// trailers, because both trailers compute their record counts from its final value.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            var remessa = new StringBuilder();

            // Counts detail records only; the headers and trailers are not numbered by it.
            var sequencial = 0;
            remessa.AppendLine(GerarHeader(boleto));
            remessa.AppendLine(GerarHeaderLote(boleto));
            // Append rather than AppendLine, because GerarDetalhe already ends each segment line
            // with a newline.
            remessa.Append(GerarDetalhe(ref sequencial));
            // The trailers receive the counter by value. With 2 slips it reaches 6, the lot
            // trailer reports 8 and the file trailer reports 10.
            remessa.AppendLine(GerarTrailerLote(boleto, sequencial));
            remessa.AppendLine(GerarTrailer(boleto, sequencial));

            return remessa.ToString();
        }

        /// <summary>
        /// File header record, built as fixed positions in field order. Changing any width shifts
        /// every field that follows it.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            var header = new StringBuilder();

            header.AppendFormat("{0:000}", boleto.NumeroBanco);
            // Lot number field. The file header uses 0000, the lot records use 0001 and the file
            // trailer uses 9999.
            header.Append("0000"); 
            #region Campo: 4 - Tipo de registro - "0" = Header de arquivo
            header.Append("0");
            #endregion
            #region Campo: 5 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            header.Append(" ".FormataCampo(9, " ", AlinhametoValor.Direita));
            #endregion
            #region Campo: 6 - Tipo de inscrição da empresa
            // An 11-character document gives 1 and a 14-character one gives 2; a null Emi_CNPJ
            // makes the lifted comparison false, so it also gives 2.
            header.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            #endregion
            #region Campo: 7 - CNPJ/CPF
            // The company document is 14 wide here and 15 wide in the lot header.
            header.Append(boleto.Emi_CNPJ.FormataCampo(14, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 8 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            header.Append(" ".FormataCampo(20, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 9 - Código da agência na qual está cadastrado o cedente
            header.Append(boleto.Agencia.FormataCampo(5, "0", AlinhametoValor.Direita));
            header.Append(boleto.DigitoAgencia.FormataCampo(1, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 10 - Código do cedente atribuído pelo banco
            header.Append(boleto.CodigoCedente.FormataCampo(14, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 11 - Nome da empresa / Nome da empresa beneficiária dos títulos
            // Upper-casing is applied after formatting, so the width does not change.
            header.Append(boleto.Emi_RazaoSocial.FormataCampo(30, " ", AlinhametoValor.Esquerda).ToUpper());
            #endregion
            #region Campo: 12 - Nome do banco
            header.Append("UNICRED DO BRASIL".FormataCampo(30, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 13 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            header.Append(" ".FormataCampo(10, " ", AlinhametoValor.Direita));
            #endregion
            #region Campo: 14 - Código de remessa/retorno
            header.Append("1");
            #endregion
            #region Campo: 15 - Data da geração da remessa
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            #endregion
            #region Campo: 16 - Hora da geração da remessa
            header.AppendFormat("{0:HHmmss}", DateTime.Now);
            #endregion
            #region Campo: 17 - Número sequencial da remessa
            // SequenciaArquivo is written with 6 digits here and with 8 digits in the lot header.
            header.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            #endregion
            #region Campo: 18 - Número da versão do layout do arquivo
            header.Append("085");
            #endregion
            #region Campo: 19 - Densidade de gravação do arquivo
            header.Append("01600");
            #endregion
            #region Campo: 20 - Para uso reservado da empresa
            // A blank or whitespace ParametroMovimento falls back to 001; otherwise it is
            // formatted to 3 characters with '0' fill.
            if (!string.IsNullOrWhiteSpace(boleto.ParametroMovimento))
                header.Append(boleto.ParametroMovimento.FormataCampo(3, "0", AlinhametoValor.Direita));
            else
                header.Append("001");
            #endregion
            #region Campo: 21 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            header.Append(" ".FormataCampo(66, " ", AlinhametoValor.Direita));
            #endregion

            return header.ToString();
        }

        /// <summary>
        /// Lot header for the single lot 0001. The file trailer declares exactly one lot, and all
        /// detail records carry the same lot number.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            var header = new StringBuilder();

            header.AppendFormat("{0:000}", boleto.NumeroBanco);
            #region Campo: 4 - Numero do lote do arquivo
            header.Append("0001");
            #endregion
            #region Campo: 5 - Tipo de registro - "1" = header de lote
            header.Append("1");
            #endregion
            #region Campo: 6 - Identificação do tipo de operação: R - significa "remessa"
            header.Append("R");
            #endregion
            #region Campo: 7 - Identificação do tipo de serviço - "01" - cobrança
            header.Append("01");
            #endregion
            #region Campo: 8 - Identificação do tipo de serviço - "  " - cobrança
            header.Append("  ");
            #endregion
            #region Campo: 9 - Número de versão do leiaute do lote
            header.Append("044");
            #endregion
            #region Campo: 10 - Uso exclusivo FEBRABAN/CNAB -  preenchido com espaços
            header.Append(" ");
            #endregion
            #region Campo: 11 - Tipo de inscrição da empresa
            header.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");
            #endregion
            #region Campo: 12 - Número de inscrição da empresa
            header.Append(boleto.Emi_CNPJ.FormataCampo(15, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 13 - Uso exclusivo do banco
            header.Append(" ".FormataCampo(20, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 14 - Número da agência e conta da empresa
            header.Append(boleto.Agencia.FormataCampo(5, "0", AlinhametoValor.Direita));
            // The agency digit uses space fill here, while the file header uses '0' fill for the
            // same value.
            header.Append(boleto.DigitoAgencia.FormataCampo(1, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 15 - Código do cedente atribuído pelo Unicred
            header.Append(boleto.CodigoCedente.FormataCampo(14, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 16 - Nome do cedente
            header.Append(boleto.Emi_RazaoSocial.FormataCampo(30, " ", AlinhametoValor.Esquerda).ToUpper());
            #endregion
            #region Campo: 17 - Mensagens
            header.Append(" ".FormataCampo(80, " ", AlinhametoValor.Direita));
            #endregion
            #region Campo: 18 - Número remessa
            // The same SequenciaArquivo as the file header, here padded to 8 digits.
            header.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            #endregion
            #region Campo: 19 - Data de geração do Arquivo
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            #endregion
            #region Campo: 20 - Uso exclusivo do banco
            // Ten zeros in a bank-reserved position.
            header.Append("0".FormataCampo(10, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 21 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            header.Append(" ".FormataCampo(31, " ", AlinhametoValor.Direita));
            #endregion

            return header.ToString();
        }

        /// <summary>
        /// Emits segments P, Q and R for each slip in the order of Boletos, with each line ending
        /// in a newline. The ref counter advances by 3 per slip. An empty Boletos gives an empty
        /// string and leaves the counter at 0.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            var detalhe = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                #region Segmento P - segmento obrigatório
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                #endregion
                #region Segmento Q - segmento obrigatório
                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));
                #endregion
                #region Segmento R - segmento obrigatório em alguns casos
                // Segment R is written for every slip; when Multa is not positive, it carries code
                // 3 and a zero amount.
                detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
                #endregion
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment P holds the charge data. Note that this method writes back defaults into the
        /// slip object (Aceite, CodigoJurosMora, CodigoProtesto), so the caller sees them after
        /// generation.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            var corpo = new StringBuilder();

            // The counter is raised before it is written, so the first P record is 00001, and for
            // consecutive slips P gets 1, 4, 7 and so on.
            sequencial += 1;

            corpo.AppendFormat("{0:000}", boleto.NumeroBanco);
            #region Campo: 4 - Numero do lote do arquivo
            corpo.Append("0001");
            #endregion
            #region Campo: 5 - Tipo de registro - "3" = detalhe segmento P e Q e R
            corpo.Append("3");
            #endregion
            #region Campo: 6 - Número sequencial do registro no lote
            // The in-lot sequence is written with 5 digits.
            corpo.AppendFormat("{0:00000}", sequencial);
            #endregion
            #region Campo: 7 - Código do segmento do registro detalhe
            corpo.Append("P");
            #endregion
            #region Campo: 8 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ");
            #endregion
            #region Campo: 9 - Código de movimento
            corpo.Append("01"); //01 = Entrada de títulos
            #endregion
            #region Campo: 10 - Número da agência e conta da empresa
            corpo.Append(boleto.Agencia.FormataCampo(5, "0", AlinhametoValor.Direita));
            corpo.Append(boleto.DigitoAgencia.FormataCampo(1, " ", AlinhametoValor.Esquerda));
            corpo.Append(boleto.Conta.FormataCampo(12, "0", AlinhametoValor.Direita));
            corpo.Append(boleto.DigitoConta.FormataCampo(1, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 11 - Uso exclusivo do banco. Obs.de geração confirmada pelo Unicred para transação 
            corpo.Append("0");
            #endregion
            #region Campo: 12 - Nosso Número
            // NossoNumero is left-aligned with space fill to 11 characters.
            corpo.Append(boleto.NossoNumero.FormataCampo(11, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 13 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ".FormataCampo(8, " ", AlinhametoValor.Direita));
            #endregion
            #region Campo: 14 - Cobrança simples ou com caucionada
            // Carteira is left-aligned with '0' fill to 2 characters.
            corpo.Append(boleto.Carteira.FormataCampo(2, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 15 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ".FormataCampo(4, " ", AlinhametoValor.Direita));
            #endregion
            // This branch tests the slip's own TipoArquivo, compared as an int, not the request's
            // TipoArquivo used for the file name. Both branches take 15 characters: 5 blanks plus
            // a right-aligned 10-character NumeroDocumento, or a 15-character left-aligned
            // NumeroDocumento.
            if (boleto.TipoArquivo == (int)TipoArquivo.Sistema)
            {
                #region Campo: 16 - Seu número
                corpo.Append(" ".FormataCampo(5, " ", AlinhametoValor.Direita));
                #endregion
                #region Campo: 17 - Usado exclusivamente pelo Unicred 
                corpo.Append((boleto.NumeroDocumento).FormataCampo(10, " ", AlinhametoValor.Direita));
                #endregion
            }
            else
            {
                #region Campo: 16 - Nº Documento
                corpo.Append(boleto.NumeroDocumento.FormataCampo(15, " ", AlinhametoValor.Esquerda));
                #endregion
            }
            #region Campo: 18 - Data para vencimento do boleto
            // Due date as ddMMyyyy.
            corpo.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            #endregion
            #region Campo: 19 - Valor nominal
            // Amounts are sent in cents with no decimal point. Valor 123.45 becomes 12345 and is
            // written as 000000000012345; any fraction left after multiplying by 100 is rounded by
            // the custom format.
            corpo.AppendFormat("{0:000000000000000}", boleto.Valor * 100m);
            #endregion
            #region Campo: 20 - Agência cobradora
            corpo.Append("00000");
            #endregion
            #region Campo: 21 - Dígito verificador
            corpo.Append("0");
            #endregion
            #region Campo: 22 – Código da espécie do título.
            corpo.Append("N");
            #endregion
            #region Campo: 23 - Identificação do título.
            corpo.Append("0");
            #endregion
            #region Campo: 24 - Aceite do título - "A" para aceite e "N" para não aceite
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";

            corpo.Append(boleto.Aceite);
            #endregion
            #region Campo: 25 - Data da emissão do boleto
            corpo.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            #endregion
            #region Campo: 26 - Código do juros de mora
            // A slip with code 0 leaves this method holding 3, so it takes the else branch below,
            // and later reads see 3.
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3;

            corpo.Append(boleto.CodigoJurosMora.ToString().FormataCampo(1, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 27 - Data do juros de mora
            // Code 1 turns JurosMora from a percentage into an amount; the slip keeps its
            // percentage. With Valor 200 and JurosMora 1, it becomes 2.00 and is written as 200.
            if (boleto.CodigoJurosMora == 1)
            {
                var jurosMoraValor = (boleto.Valor * boleto.JurosMora / 100m).Round(2);
                // The interest date is written as eight zeros in both branches.
                corpo.Append("00000000");
                corpo.AppendFormat("{0:000000000000000}", jurosMoraValor * 100m);
            }
            else
            {
                corpo.Append("00000000");
                // Any code other than 1 sends JurosMora as given, in hundredths; a JurosMora of
                // 0.50 is written as 50.
                corpo.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100m);
            }
            #endregion
            #region Campo: 28 - Código do desconto
            // CodigoDesconto is written as one digit, with no default applied.
            corpo.Append(boleto.CodigoDesconto.ToString().FormataCampo(1, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 29 - Data do desconto
            // A zero or negative code writes an all-zero date and an all-zero amount (8 + 15
            // digits).
            if (boleto.CodigoDesconto > 0)
            {
                // The discount date is always the due date.
                corpo.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        // Code 1 sends a fixed amount in cents; 12.30 becomes 1230.
                        corpo.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100m);
                        break;
                    case 2:
                        // Code 2 sends the percentage in hundredths; 5 becomes 500.
                        corpo.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100m);
                        break;
                    case 3:
                    case 4:
                        // Codes 3 and 4 turn the DescontoAntecipacao percentage into an amount per
                        // day over 30 days. With Valor 300 and DescontoAntecipacao 3, 300 × 3 /
                        // 100 = 9 and 9 / 30 = 0.30, which is written as 30.
                        corpo.AppendFormat("{0:000000000000000}", ((boleto.Valor * boleto.DescontoAntecipacao / 100m / 30m).Round(2) * 100m));
                        break;
                    case 5:
                        // Code 5 spreads DescontoAntecipacao, used as an amount, over 30 days. 15
                        // gives 0.50, which is written as 50.
                        corpo.AppendFormat("{0:000000000000000}", ((boleto.DescontoAntecipacao / 30m).Round(2) * 100m));
                        break;
                }
            }
            else
            {
                corpo.Append("00000000");
                corpo.Append("000000000000000");
            }
            #endregion
            #region Campo: 30 - Redução/Valor do desconto
            // Fifteen zeros come before the ValorAbatimento amount, which is written in cents.
            corpo.Append("000000000000000");
            corpo.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100m);
            #endregion
            #region Campo: 31 - Usado exclusivamente pela FEBRABAN/CNAB
            // NumeroDocumento is repeated here, left-aligned to 25 characters.
            corpo.Append(boleto.NumeroDocumento.FormataCampo(25, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 32 - Código para protesto
            // The default of 3 is written back even when Protesto is false.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;

            // When Protesto is false, the record always carries 3 and 00, whatever CodigoProtesto
            // holds.
            if (boleto.Protesto)
            {
                corpo.Append(boleto.CodigoProtesto.ToString().FormataCampo(1, "0", AlinhametoValor.Direita));
                // NumeroDiasProtesto is written with two digits.
                corpo.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                corpo.Append("3");
                corpo.Append("00");
            }
            #endregion
            #region Campo: 33 - Código para baixa/devolução - "0" = não baixar/não devolver
            corpo.Append("0");
            #endregion
            #region Campo: 34 - Número de dias para baixa ou devolução
            // Three blanks for the number of days, matching the 0 code above.
            corpo.Append("   ");
            #endregion
            #region Campo: 35 - Código da moeda
            corpo.Append("09");
            #endregion
            #region Campo: 36 - Uso exclusivo FEBRABAN/CNAB - preenchido com zeros
            corpo.Append("0000000000");
            #endregion
            #region Campo: 37 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ");
            #endregion
            return corpo.ToString();
        }

        /// <summary>
        /// Segment Q carries the payer and, when present, the guarantor. Its counter value is one
        /// above the slip's P record.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            var corpo = new StringBuilder();

            sequencial += 1;

            corpo.AppendFormat("{0:000}", boleto.NumeroBanco);

            #region Campo: 4 - Numero do lote do arquivo
            corpo.Append("0001");
            #endregion
            #region Campo: 5 - Tipo de registro - "3" = detalhe segmento P e Q e R
            corpo.Append("3");
            #endregion
            #region Campo: 6 - Número sequencial do registro no lote
            corpo.AppendFormat("{0:00000}", sequencial);
            #endregion
            #region Campo: 7 - Código do segmento do registro detalhe
            corpo.Append("Q");
            #endregion
            #region Campo: 8 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ");
            #endregion
            #region Campo: 9 - Código de movimento
            corpo.Append("01"); // 01 = Entrada de títulos
            #endregion
            #region Campo: 10 - Tipo de inscrição do cliente
            // As in the headers: 11 characters give 1, while any other length or null gives 2.
            corpo.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");
            #endregion
            #region Campo: 11 - CNPJ/CPF
            corpo.Append(boleto.Cli_CPFCNPJ.FormataCampo(15, "0", AlinhametoValor.Direita));
            #endregion
            #region Campo: 12 - Nome do cliente
            corpo.Append(boleto.Cli_NomeRazaoSocial.FormataCampo(40, " ", AlinhametoValor.Esquerda).ToUpper());
            #endregion
            #region Campo: 13 - Endereço do cliente
            // Street, number and complement are joined with single spaces and then trimmed, so
            // empty parts leave no trailing blanks; "RUA A" with no number or complement becomes
            // "RUA A". An empty number between two filled parts leaves a double space.
            corpo.Append((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim().FormataCampo(40, " ", AlinhametoValor.Esquerda).ToUpper());
            #endregion
            #region Campo: 14 - Bairro do cliente
            corpo.Append(boleto.Cli_Bairro.FormataCampo(15, " ", AlinhametoValor.Esquerda).ToUpper());
            #endregion
            #region Campo: 15 - CEP do cliente
            // CEP is reduced to digits and then formatted to 8 characters with '0' fill.
            corpo.Append(boleto.Cli_CEP.SomenteNumeros().FormataCampo(8, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 16 - Cidade do cliente
            corpo.Append(boleto.Cli_Cidade.FormataCampo(15, " ", AlinhametoValor.Esquerda).ToUpper());
            #endregion
            #region Campo: 17 - UF do cliente
            corpo.Append(boleto.Cli_Estado.FormataCampo(2, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 18 - Tipo de Inscrição
            // Guarantor fields are filled only when Aval_NomeRazaoSocial is not blank;
            // Aval_CPFCNPJ alone is ignored.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                corpo.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");
                #endregion
                #region Campo: 19
                corpo.Append(boleto.Aval_CPFCNPJ.FormataCampo(15, "0", AlinhametoValor.Direita));
                #endregion
                #region Campo: 20
                corpo.Append(boleto.Aval_NomeRazaoSocial.FormataCampo(40, " ", AlinhametoValor.Esquerda));
                #endregion
            }
            else
            {
                // Without a guarantor, the type is 0, the document is 15 zeros and the name is 40
                // blanks, so the record width does not change.
                corpo.Append("0");
                corpo.Append("000000000000000");
                corpo.Append(" ".FormataCampo(40, " ", AlinhametoValor.Direita));
            }
            #region Campo: 21 - Código do banco onde o título será compensado
            corpo.Append("000");
            #endregion
            #region Campo: 22 - Agência mantenedora do título
            #endregion
            // Twenty-eight blanks close the record after the compensation bank code.
            corpo.Append(" ".FormataCampo(28, " ", AlinhametoValor.Direita));
            return corpo.ToString();
        }

        /// <summary>
        /// Segment R carries the fine data. Its counter value is two above the slip's P record.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            var corpo = new StringBuilder();

            sequencial += 1;

            corpo.AppendFormat("{0:000}", boleto.NumeroBanco);
            #region Campo: 4 - Numero do lote do arquivo
            corpo.Append("0001");
            #endregion
            #region Campo: 5 - Tipo de registro - "3" = detalhe segmento P e Q e R
            corpo.Append("3");
            #endregion
            #region Campo: 6 - Número sequencial do registro no lote
            corpo.AppendFormat("{0:00000}", sequencial);
            #endregion
            #region Campo: 7 - Código do segmento do registro detalhe
            corpo.Append("R");
            #endregion
            #region Campo: 8 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ");
            #endregion
            #region Campo: 9 - Código de movimento
            corpo.Append("01"); // 01 = Entrada de títulos
            #endregion
            #region Campo: 10 - Desconto 2 + Campo: 11 - Data do Desconto 2
            // Forty-eight zeros fill both the second-discount value and its date.
            corpo.Append("0".FormataCampo(48, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 12 - Código da multa
            // The fine code depends only on the sign of Multa: a positive value gives 2, and zero
            // or a negative value gives 3.
            if (boleto.Multa > 0)
                corpo.Append("2"); // 2 = Campo Multa preenchido, cobrar multa após vencimento percentual informado neste arquivo.
            else
                corpo.Append("3"); //3 = Não cobrar multa
            #endregion
            #region Campo: 13 - Data da multa
            corpo.Append(" ".FormataCampo(8, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 14 - Valor/Percentual a ser aplicado
            // Multa is written in hundredths whatever the code, so a Multa of 2 becomes
            // 000000000000200.
            corpo.AppendFormat("{0:000000000000000}", boleto.Multa * 100m);
            #endregion
            #region Segmento 110 posições para mensagem a ordem de cada mensagem é informada na instrução  
            // The 110-character message area is left blank.
            corpo.Append(" ".FormataCampo(110, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 15 - Uso exclusivo FEBRABAN/CNAB - preenchido com zeros
            corpo.Append("0".FormataCampo(32, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 16 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            corpo.Append(" ".FormataCampo(9, " ", AlinhametoValor.Esquerda));
            #endregion
            return corpo.ToString();
        }

        /// <summary>
        /// Lot trailer. Sequencial is a copy holding the number of detail records.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            var trailer = new StringBuilder();

            trailer.AppendFormat("{0:000}", boleto.NumeroBanco);
            #region Campo: 4 - Numero do lote do arquivo
            trailer.Append("0001");
            #endregion
            #region Campo: 5 - Tipo de registro - "5" - Trailer de lote
            trailer.Append("5");
            #endregion
            #region Campo: 6 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            trailer.Append(" ".FormataCampo(9, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 7 - Quantidade de registros no lote
            // The lot count adds the lot header and this trailer to the detail records; 2 slips
            // give 6 + 2 = 8.
            int total = sequencial + 2; // soma dos registros usados mais o header e o treiller do lote
            trailer.AppendFormat("{0:000000}", total); // Volume de registros no lote
            #endregion
            #region Campo: 8 - Quantidade de títulos em cobrança, não preencher
            // The count and total fields below are all written as zeros and do not use the slip
            // data.
            trailer.Append("000000");
            #endregion
            #region Campo: 9 - Valor total dos títulos em carteiras, não preencher
            trailer.Append("00000000000000000");
            #endregion
            #region Campo: 10 - Quantidade de títulos em cobrança simples, não preencher
            trailer.Append("0".FormataCampo(6, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 11 - Valor total dos títulos em carteiras, não preencher
            trailer.Append("0".FormataCampo(17, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 12 - Quantidade de títulos em cobrança vinculada, não preencher
            trailer.Append("0".FormataCampo(6, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 13 - Valor total dos títulos em carteiras, não preencher
            trailer.Append("0".FormataCampo(17, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 14 - Quantidade de títulos em cobrança caucionada, não preencher
            trailer.Append("0".FormataCampo(6, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 15 - Valor total dos títulos em carteiras, não preencher
            trailer.Append("0".FormataCampo(17, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 16 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            trailer.Append(" ".FormataCampo(8, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 17 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            trailer.Append(" ".FormataCampo(117, " ", AlinhametoValor.Esquerda));
            #endregion

            return trailer.ToString();
        }

        /// <summary>
        /// File trailer. It declares one lot and the total number of records in the file.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            var trailer = new StringBuilder();

            trailer.AppendFormat("{0:000}", boleto.NumeroBanco);
            #region Campo: 4 - Numero do lote do arquivo
            trailer.Append("9999");
            #endregion
            #region Campo: 5 - Tipo de registro - "9" - Trailer de arquivo
            trailer.Append("9");
            #endregion
            #region Campo: 6 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            trailer.Append(" ".FormataCampo(9, " ", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 7, - Quantidade de lotes do arquivo
            // Always one lot, matching the single lot 0001 written above.
            trailer.Append("000001");
            #endregion
            #region Campo: 8 - Quantidade de registros no arquivo
            // This changes only the local copy. With 2 slips, 6 detail records + 4 gives 10.
            sequencial += 4; // soma dos registros usados mais o header e o treiller do lote mais o header e trailler do arquivo
            trailer.AppendFormat("{0:000000}", sequencial);
            #endregion
            #region Campo: 9 - Quantidade de contas para conciliação, não preencher
            trailer.Append("0".FormataCampo(6, "0", AlinhametoValor.Esquerda));
            #endregion
            #region Campo: 10 - Uso exclusivo FEBRABAN/CNAB - preenchido com brancos
            trailer.Append(" ".FormataCampo(205, " ", AlinhametoValor.Esquerda));
            #endregion

            return trailer.ToString();
        }

    }
}
