/*
 * Builds a CNAB 240 remittance text for Caixa from an MV_RemessaBoleto and returns it as an
 * MV_Arquivo. Gerar picks a file name by TipoArquivo, has GerarRemessa assemble the text, and
 * writes it to disk only when GravarArquivo is set. GerarRemessa emits the records in a fixed
 * order: file header, batch header, one P, Q and R segment per slip, batch trailer, file trailer.
 * The detail builders share a record counter passed by ref, and both trailers derive their record
 * counts from its final value. Bank and account data in the headers and trailers come from the
 * first slip only, while each detail segment reads its own slip.
 */
namespace Jalritor.Boleto.Cobranca.Remessa.Caixa.Layouts
{
    using System;
    using System.Linq;
    using System.Text;
    using Entidades;
    using Jalritor.Boleto.Entidades;
    using Cobranca.UtilBoleto;
    using Evvavex.Util;

    /// <summary>
    /// Each call to Gerar reads DateTime.Now again, and building segment P can change the slips it
    /// reads (Aceite and JurosMora), so the input after a call may not match the input before it.
    /// </summary>
    internal class CNAB240_SICOB
    {
        /// <summary>
        /// Source of every slip, the file type, the sequence numbers and the disk flag; every
        /// builder reads it, and none of them replaces it.
        /// </summary>
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240_SICOB(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Any exception raised while naming, building or saving is rethrown from the catch, so
        /// callers see a single exception type with the original as its inner exception.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            var arquivo = new MV_Arquivo();
            try
            {
                // With an empty Boletos list this is null, and the first builder or Finnet name
                // that reads a slip field throws inside the try.
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name is the result of MesArquivo, the current day as two digits and
                        // the sequence padded to four digits, e.g. sequence 37 on day 5 gives that
                        // result followed by 050037.CRM.
                        arquivo.Nome = string.Format("{0}{1:dd}{2:0000}.CRM", FuncoesHelper.MesArquivo(), DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        // Bank number padded to three digits, the first slip's Finnet account,
                        // today's date as ddMMyy and the Finnet sequence, e.g. bank 104 gives
                        // COB.104. followed by the account, the date, the sequence and .REM.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                    // Any other type leaves Nome and Extensao unset, but the content is still
                    // built and may still be saved with them.
                    default:
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                // Diretorio is set only here; when GravarArquivo is false it stays unset and the
                // caller gets the content alone.
                if (_remessaBoleto.GravarArquivo) arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception e)
            {
                // Only the message and the inner exception carry over, so the original exception
                // type is visible only through InnerException.
                throw new Exception(e.Message, e);
            }

            return arquivo;
        }

        /// <summary>
        /// The order below is the record order of the file; sequencial must be fully counted by
        /// GerarDetalhe before either trailer is built, since both derive their counts from it.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            var conteudoRemessa = new StringBuilder();
            int sequencial = 0;
            int quantidadeRegistros = 0;

            conteudoRemessa.AppendLine(GerarHeader(boleto));
            conteudoRemessa.AppendLine(GerarHeaderLote(boleto));
            // Append rather than AppendLine because each segment already ends with its own line
            // break; every record line, including the last trailer, ends with Environment.NewLine.
            conteudoRemessa.Append(GerarDetalhe(ref sequencial, ref quantidadeRegistros));
            // quantidadeRegistros counts slips while sequencial counts detail records, three per
            // slip, e.g. 2 slips give 2 and 6.
            conteudoRemessa.AppendLine(GerarTrailerLote(boleto, quantidadeRegistros, sequencial));
            conteudoRemessa.AppendLine(GerarTrailer(boleto, sequencial));

            return conteudoRemessa.ToString();
        }

        /// <summary>
        /// File header record, built from the first slip; every value goes into a fixed-width slot,
        /// so adding or removing an Append shifts every later field.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            var header = new StringBuilder();

            header.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            header.Append("0000"); //Lote de Serviço
            header.Append("0"); //Tipo de Registro
            header.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            // A null CNPJ makes the lifted comparison false, so it is typed as 2, the same as any
            // value longer than 11 characters.
            header.Append((boleto.Emi_CNPJ?.Length <= 11) ? "1" : "2");
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 16, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 12, "0", AlinhametoValor.Direita));
            // Two check digits from Caixa.DVNossoNumero: the first over the cedente code padded to
            // 8 digits, the second over the agency at 4 digits followed by the cedente code at 8
            // digits, each put into a one-character field.
            header.Append(FuncoesHelper.FormataCampo(new Caixa().DVNossoNumero(string.Format("{0:00000000}", ConversorHelper.Int(boleto.CodigoCedente))), 1, "0", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo(new Caixa().DVNossoNumero(string.Format("{0:0000}{1:00000000}", ConversorHelper.Int(boleto.Agencia), ConversorHelper.Int(boleto.CodigoCedente))), 1, "0", AlinhametoValor.Direita));
            // Unlike the payer name in segment Q, this name is uppercased but not passed through
            // RemoveAcentos.
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            header.Append(FuncoesHelper.FormataCampo("CAIXA ECONOMICA FEDERAL", 30, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            header.Append("1");
            // Date and time come from two separate reads of the clock, written as ddMMyyyy and
            // HHmmss.
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            header.AppendFormat("{0:HHmmss}", DateTime.Now);
            header.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            header.Append("030");
            header.Append("00000");
            header.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
            header.Append(FuncoesHelper.FormataCampo("REMESSA-PRODUCAO", 20, " ", AlinhametoValor.Esquerda));
            header.Append(FuncoesHelper.FormataCampo(" ", 29, " ", AlinhametoValor.Direita));

            return header.ToString();
        }

        /// <summary>
        /// Batch header for the single batch 0001; it repeats the account block of the file header,
        /// but the CNPJ slot here is 15 wide instead of 14.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            var headerLote = new StringBuilder();

            headerLote.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            headerLote.Append("0001"); //Lote de Serviço
            headerLote.Append("1"); //Tipo de Registro
            headerLote.Append("R"); //Tipo de Operação
            headerLote.Append("01"); //Tipo de Serviço
            headerLote.Append("00"); //Reservado (uso Caixa)
            headerLote.Append("020"); //Nº da Versão do Layout do LOTE
            headerLote.Append(" "); //Reservado (uso exclusivo FEBRABAN/CNAB)
            headerLote.Append((boleto.Emi_CNPJ?.Length <= 11) ? "1" : "2");
            // Fifteen positions here against fourteen in the file header, so the same CNPJ gets
            // one more leading pad character.
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 16, "0", AlinhametoValor.Direita));
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Esquerda));
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Esquerda));
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 12, "0", AlinhametoValor.Direita));
            headerLote.Append(FuncoesHelper.FormataCampo(new Caixa().DVNossoNumero(string.Format("{0:00000000}", ConversorHelper.Int(boleto.CodigoCedente))), 1, "0", AlinhametoValor.Direita));
            headerLote.Append(FuncoesHelper.FormataCampo(new Caixa().DVNossoNumero(string.Format("{0:0000}{1:00000000}", ConversorHelper.Int(boleto.Agencia), ConversorHelper.Int(boleto.CodigoCedente))), 1, "0", AlinhametoValor.Direita));
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita)); //Mensagem 1
            // The same file sequence as the header, here padded to 8 digits instead of 6.
            headerLote.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            headerLote.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            headerLote.Append("00000000");
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return headerLote.ToString();
        }

        /// <summary>
        /// Writes segments P, Q and R for each slip in list order; both counters are advanced here
        /// and read later by the trailers.
        /// </summary>
        private string GerarDetalhe(ref int sequencial, ref int quantidadeRegistros)
        {
            var detalhe = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));
                detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
                // Incremented once per slip, after its three segments, so it ends equal to the
                // slip count.
                quantidadeRegistros++;
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment P carries the slip's identity, amount, due date, interest, discount, rebate and
        /// protest settings.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            var segP = new StringBuilder();
            // Incremented before it is written, so the first P is 00001 and slip n gets 3n-2, 3n-1
            // and 3n for P, Q and R.
            sequencial++;

            segP.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            segP.Append("0001"); //Lote de Serviço
            segP.Append("3"); //Tipo de Registro
            segP.AppendFormat("{0:00000}", sequencial); //Nº Sequencial do Registro no Lote
            segP.Append("P"); //Cód. Segmento do Registro Detalhe
            segP.Append(" "); //Reservado (uso exclusivo FEBRABAN/CNAB)
            segP.Append("01"); //Código de Movimento Remessa
            segP.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            segP.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, "0", AlinhametoValor.Direita));
            segP.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 12, "0", AlinhametoValor.Direita));
            segP.Append(FuncoesHelper.FormataCampo(new Caixa().DVNossoNumero(string.Format("{0:00000000}", ConversorHelper.Int(boleto.CodigoCedente))), 1, "0", AlinhametoValor.Direita));
            // Here the cedente code is padded to 12 digits, so DVNossoNumero receives 16 digits
            // rather than the 12 used for the same digit in both headers.
            segP.Append(FuncoesHelper.FormataCampo(new Caixa().DVNossoNumero(string.Format("{0:0000}{1:000000000000}", ConversorHelper.Int(boleto.Agencia), ConversorHelper.Int(boleto.CodigoCedente))), 1, "0", AlinhametoValor.Direita));
            segP.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
            segP.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 11, "0", AlinhametoValor.Direita));
            segP.Append("1"); //Cobrança Simples
            segP.Append("1"); //Forma de Cadastro no Banco
            segP.Append("2"); //Tipo de Documento

            // Cedente writes 22 and Banco writes 11; any other value appends nothing, which leaves
            // the record two characters short and shifts every later field.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    segP.Append("2");
                    segP.Append("2");
                    break;
                case Emitente.Banco:
                    segP.Append("1");
                    segP.Append("1");
                    break;
                default:
                    break;
            }

            segP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 11, " ", AlinhametoValor.Esquerda)); //Identificação do Título no Banco
            segP.Append(FuncoesHelper.FormataCampo(" ", 4, " ", AlinhametoValor.Direita));
            segP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            // The amount in cents, formatted with no decimals in 15 digits, e.g. 1234.56 becomes
            // 000000000123456.
            segP.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            segP.Append("00000");
            segP.Append("0");
            segP.Append("02"); //Espécie de Título

            // A blank Aceite is replaced on the slip object itself, so the caller's slip holds N
            // after the call.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";

            segP.Append(boleto.Aceite);
            segP.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);

            // Codes other than 0 to 3 append nothing here, leaving the interest code, date and
            // amount out and shifting the rest of the record.
            switch (boleto.CodigoJurosMora)
            {
                case 1: //Valor por Dia
                    segP.Append("1");
                    segP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
                    // Here JurosMora is read as a percent of the slip value and becomes a daily
                    // amount. For 1,000.00 at 0.33 it becomes 3.30. The field on the slip is left
                    // as it was.
                    var jurosMoraDia = ConversorHelper.Round(boleto.Valor * boleto.JurosMora / 100, 2);
                    segP.AppendFormat("{0:000000000000000}", jurosMoraDia * 100);
                    break;
                case 2: //Percentual Mensal
                    segP.Append("2");
                    segP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
                    // The rounded rate is stored back on the slip, e.g. 2.456 becomes 2.46 and is
                    // written as 246.
                    boleto.JurosMora = ConversorHelper.Round(boleto.JurosMora, 2);
                    segP.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
                    break;
                // Codes 0 and 3 both write exemption code 3 with a zero date and a zero amount.
                case 0: //Isento
                case 3: //Isento
                    segP.Append("3");
                    segP.Append("00000000");
                    segP.Append("000000000000000");
                    break;
            }

            // The discount code occupies one position; its value selects which amount follows.
            segP.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));

            if (boleto.CodigoDesconto > 0)
            {
                // Unlike interest and fine, the discount date is the due date itself, not the day
                // after it; a code above 5 writes this date but no amount.
                segP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);

                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        segP.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        segP.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                    case 4:
                        // Codes 3 and 4 treat DescontoAntecipacao as a percent of the value spread
                        // over 30 days, e.g. 1000.00 at 3 gives 30.00 / 30 = 1.00, written as 100.
                        segP.AppendFormat("{0:000000000000000}", ConversorHelper.Round((boleto.Valor * boleto.DescontoAntecipacao / 100) / 30, 2) * 100);
                        break;
                    case 5:
                        // Code 5 treats DescontoAntecipacao as an amount spread over 30 days, e.g.
                        // 45.00 gives 1.50, written as 150.
                        segP.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100);
                        break;
                }
            }
            else
            {
                // A code of 0 or below fills the date and amount slots with zeros so the record
                // keeps its length.
                segP.Append("00000000");
                segP.Append("000000000000000");
            }

            segP.Append("000000000000000");
            segP.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            // NumeroDocumento is written a second time here, in a 25-character slot.
            segP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));//Código do cliente, chave do pagador no banco.
            
            // With protest, the slip's code and day count are used and return is set to code 2
            // with zero days; without it, protest code 3 and return after 60 days are fixed.
            if (boleto.Protesto)
            {
                segP.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita)); //Código para Protesto
                segP.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //Prazo para Protesto
                segP.Append("2"); //Código para Baixa/Devolução
                segP.Append("000"); //Número de Dias para Baixa/Devolução
            }
            else
            {
                segP.Append("3"); //Código para Protesto
                segP.Append("00"); //Prazo para Protesto
                segP.Append("1"); //Código para Baixa/Devolução
                segP.Append("060"); //Número de Dias para Baixa/Devolução
            }

            segP.Append("09"); //Código da Moeda
            segP.Append(FuncoesHelper.FormataCampo(" ", 11, " ", AlinhametoValor.Direita));

            return segP.ToString();
        }

        /// <summary>
        /// Segment Q carries the payer's and guarantor's identification and address; text fields
        /// lose accents and most are uppercased.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            var segQ = new StringBuilder();
            sequencial++;

            segQ.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            segQ.Append("0001"); //Lote de Serviço
            segQ.Append("3"); //Tipo de Registro
            segQ.AppendFormat("{0:00000}", sequencial); //Nº Sequencial do Registro no Lote
            segQ.Append("Q"); //Cód. Segmento do Registro Detalhe
            segQ.Append(" ");
            segQ.Append("01"); //Código de Movimento Remessa
            // As in the headers, a null document makes the comparison false and writes type 2.
            segQ.Append((boleto.Cli_CPFCNPJ?.Length <= 11) ? "1" : "2");
            segQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            segQ.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            // Street, number and complement are joined with single spaces and trimmed only at the
            // ends, e.g. street, 10 and an empty complement give the street followed by 10 with no
            // trailing space.
            segQ.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim()), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            segQ.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_Bairro), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            // Only the digits of the postal code are kept before being fit into 8 positions.
            segQ.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda));
            segQ.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Cli_Cidade), 15, " ", AlinhametoValor.Esquerda).ToUpper());
            segQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            // The guarantor block is filled only when a guarantor name is present; otherwise type
            // 0, zeros and blanks keep the record length.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                segQ.Append((boleto.Aval_CPFCNPJ?.Length <= 11) ? "1" : "2");
                segQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                segQ.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.Aval_NomeRazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            }
            else
            {
                segQ.Append("0");
                segQ.Append("000000000000000");
                segQ.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }

            segQ.Append(FuncoesHelper.FormataCampo(" ", 31, " ", AlinhametoValor.Direita));

            return segQ.ToString();
        }

        /// <summary>
        /// Segment R carries the fine and the bank message; its first 48 positions after the
        /// movement code are left blank.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            var segR = new StringBuilder();
            sequencial++;

            segR.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            segR.Append("0001"); //Lote de Serviço
            segR.Append("3"); //Tipo de Registro
            segR.AppendFormat("{0:00000}", sequencial); //Nº Sequencial do Registro no Lote
            segR.Append("R"); //Cód. Segmento do Registro Detalhe
            segR.Append(" ");
            segR.Append("01"); //Código de Movimento Remessa
            segR.Append(FuncoesHelper.FormataCampo(" ", 48, " ", AlinhametoValor.Esquerda));

            // A positive fine gets code 2 and starts the day after the due date; otherwise code 0
            // and a zero date.
            if (boleto.Multa > 0)
            {
                segR.Append("2");
                segR.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));
            }
            else
            {
                segR.Append("0");
                segR.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Esquerda));
            }

            // The amount is written in either branch, so a zero fine becomes fifteen zeros, e.g.
            // 2.50 becomes 000000000000250.
            segR.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            segR.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));
            // The message loses its accents but, unlike the payer fields, is not uppercased.
            segR.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(boleto.MensagemBanco), 40, " ", AlinhametoValor.Esquerda));
            segR.Append(FuncoesHelper.FormataCampo(" ", 101, " ", AlinhametoValor.Esquerda));

            return segR.ToString();
        }

        /// <summary>
        /// Batch trailer; counts and total come from the detail pass and the full slip list, not
        /// from the first slip.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int quantidadeRegistros, int sequencial)
        {
            var trailer = new StringBuilder();
            // Values are summed first and rounded once, e.g. 150.25 and 49.75 give 200.00, written
            // in 17 digits as 20000.
            var valorTotal = ConversorHelper.Round(_remessaBoleto.Boletos.Sum(x => x.Valor), 2);

            trailer.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            trailer.Append("0001"); //Lote de Serviço
            trailer.Append("5"); //Tipo de Registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // Detail records plus the batch header and this trailer, e.g. 2 slips give 6 + 2 = 8.
            trailer.AppendFormat("{0:000000}", sequencial + 2);
            trailer.AppendFormat("{0:000000}", quantidadeRegistros);
            trailer.AppendFormat("{0:00000000000000000}", valorTotal * 100);
            // Three pairs of 6-digit count and 17-digit value slots, all written as zeros.
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));

            return trailer.ToString();
        }

        /// <summary>
        /// File trailer closing the whole file; it assumes exactly one batch.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            var trailer = new StringBuilder();

            trailer.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco na compensação
            trailer.Append("9999"); //Lote de Serviço
            trailer.Append("9"); //Tipo de Registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            // The batch count, fixed at one since only batch 0001 is ever written.
            trailer.Append("000001");
            // Every record in the file: the details plus file header, batch header, batch trailer
            // and this trailer, e.g. 2 slips give 6 + 4 = 10.
            trailer.AppendFormat("{0:000000}", sequencial + 4);
            trailer.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Esquerda));
            trailer.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return trailer.ToString();
        }
    }
}
