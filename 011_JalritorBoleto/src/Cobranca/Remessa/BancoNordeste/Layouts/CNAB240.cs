using System;
using System.Linq;
using System.Text;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using Evvavex.Util;
using Jalritor.Util;

namespace Jalritor.Boleto.Cobranca.Remessa.BancoNordeste.Layouts
{
    /// <summary>
    /// Writes one remittance file for one bank account. Header fields come from the first slip
    /// only, so every slip in the remittance must share the same bank, agency, account and issuer.
    /// </summary>
    internal class CNAB240
    {
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Builds the file name from the first slip, renders the content, and writes it to disk
        /// only when GravarArquivo is set. With an empty Boletos list, boleto is null and the first
        /// member access throws. Any failure is rethrown with the same message, wrapping the
        /// original as the inner exception.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                var boleto = _remessaBoleto.Boletos.FirstOrDefault();

                // For any TipoArquivo other than Sistema or Finnet, Nome and Extensao keep their
                // defaults. The content is still generated.
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name is the first five characters of CodigoCedente, then the month
                        // code from MesArquivo, then the two-digit day. Two files for the same
                        // account on the same day get the same name.
                        arquivo.Nome = string.Format("{0}{1}{2:dd}.REM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), FuncoesHelper.MesArquivo(), DateTime.Now);

                        arquivo.Extensao = Extencion.REM;
                        break;
                    case TipoArquivo.Finnet:
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);

                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo) arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message, e);
            }

            return arquivo;
        }

        /// <summary>
        /// Order matters. Each detail segment increments sequencial, and both trailers read its
        /// final value, so the detail block must be built before the trailers.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder linha = new StringBuilder();

            int sequencial = 0;

            linha.AppendLine(GerarHeader(boleto));
            linha.AppendLine(GerarHeaderLote(boleto));
            // Append rather than AppendLine, because GerarDetalhe already ends every segment with
            // a line break.
            linha.Append(GerarDetalhe(ref sequencial));
            linha.AppendLine(GerarTrailerLote(boleto, sequencial));
            linha.AppendLine(GerarTrailer(boleto, sequencial));

            return linha.ToString();
        }

        /// <summary>
        /// File header record. The literal widths add up to the fixed 240-column line, so resizing
        /// any field shifts everything after it.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder header = new StringBuilder();

            #region Registro Header

            header.AppendFormat("{0:000}", boleto.NumeroBanco);  // 01        Código do Banco
            header.Append("0000");                              // 02        Lote de serviço 
            header.Append("0");                                 // 03        Tipo de registro
            header.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));    // 04        Uso exclusivo FEBRABAN/CNAB
            // Eleven digits or fewer is treated as a CPF (1), anything longer as a CNPJ (2). A
            // null Emi_CNPJ makes the comparison false and yields "2".
            header.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");                          // 05        Tipo de inscrição CD/CP
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));   // 06        Número de inscrição
            header.Append("00000000000000000000");                                              // 07        Convênio cobrança
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));       // 08        Agência beneficiária
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));  // 09        Dígito verificador - Agência
            header.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));          // 10        Proprietário do serviço
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));    // 11        Dígito verificador - conta
            header.Append(" ");                                         // 12        Brancos
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));    // 13        Nome proprietário serviço
            header.Append(FuncoesHelper.FormataCampo("B.DO NORDESTE", 30, " ", AlinhametoValor.Esquerda));    // 14        Nome do Banco
            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));   // 15        Uso exclusivo FEBRABAN/CNAB
            header.Append("1");                                         // 16        Código Remessa
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now);           // 17        Data de geração do arquivo
            header.AppendFormat("{0:HHmmss}", DateTime.Now);             // 18        Hora de geração do arquivo
            // Appears again, zero-padded to 8, in the batch header. Both must carry the same
            // remittance number.
            header.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);   // 19        Nº sequencial do arquivo
            header.Append("083");                                       // 20        Nº da versão do layout do arquivo
            header.Append("00000");                             // 21        Densidade de gravação do arquivo
            header.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));    // 22        Uso exclusivo FEBRABAN/CNAB

            #endregion Registro Header

            return header.ToString();
        }

        /// <summary>
        /// Batch header for the single batch 0001. Every detail and batch trailer record repeats
        /// that batch number.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder headerLote = new StringBuilder();

            #region Registro Header de Lote

            headerLote.AppendFormat("{0:000}", boleto.NumeroBanco);         // 01        Código do Banco na compensação
            headerLote.Append("0001");                                         // 02        Lote de serviço
            headerLote.Append("1");                                            // 03        Tipo de registro
            headerLote.Append("R");                                            // 04        Tipo de operação 
            headerLote.Append("01");                                           // 05        Tipo de serviço
            headerLote.Append("  ");                                         // 06        Uso exclusivo FEBRABAN/CNAB
            headerLote.Append("042");                                          // 07        Nº da versão do layout do lote
            headerLote.Append(" ");                                            // 08        Uso Exclusivo FEBRABAN
            headerLote.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");     // 09        Tipo de inscrição CD/CP
            // The inscription number is 15 wide here but 14 in the file header, because the batch
            // layout gives it one more digit.
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));   // 10       Nº de inscrição
            headerLote.Append(FuncoesHelper.FormataCampo("0", 20, "0", AlinhametoValor.Esquerda)); // 11        Código do Convênio
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));       // 12        Agência beneficiária
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));// 13        Dígito verificador - Agência
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));        // 14        Proprietário do serviço
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));  // 15        Dígito verificador - conta
            headerLote.Append(" ");                                         // 16        Brancos
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));  // 17        Nome proprietário serviço
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Esquerda));              // 18        Mensagem exclusiva FEBRABAN/CNAB
            headerLote.Append(FuncoesHelper.FormataCampo(_remessaBoleto.SequenciaArquivo.ToString(), 8, "0", AlinhametoValor.Direita));      // 19        Nº remessa/retorno
            headerLote.AppendFormat("{0:ddMMyyyy}", DateTime.Now);             // 20        Data de gravação remessa/retorno
            headerLote.Append("00000000");                                      // 21        Data de crédito
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Esquerda));              // 22        Mensagem exclusiva FEBRABAN/CNAB

            #endregion Registro Header de Lote

            return headerLote.ToString();
        }

        /// <summary>
        /// Per slip, always writes P and Q, and writes R only when Multa is positive. A slip
        /// therefore takes 2 or 3 records, and sequencial ends as the total number of detail
        /// records.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();

            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                if (boleto.Multa > 0)
                    detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment P holds the slip's title data: account, our number, due date, amount, interest,
        /// discount, rebate and protest. This method overwrites Aceite on the slip; JurosMora
        /// is left as it was.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder segmentoP = new StringBuilder();


            // Incremented before the record is written, so the first detail record in the batch is
            // 00001.
            sequencial++;

            #region Registro Detalhe - Segmento P

            segmentoP.AppendFormat("{0:000}", boleto.NumeroBanco);          // 001         Código do Banco
            segmentoP.Append("0001");                                          // 002         Lote de serviço
            segmentoP.Append("3");                                             // 003         Tipo de registro
            segmentoP.AppendFormat("{0:00000}", sequencial);                   // 004         Nº sequencial do reg. Lote
            segmentoP.Append("P");                                             // 005         Cód. Segmento do reg. detalhe
            segmentoP.Append(" ");                                             // 006         Uso exclusivo FEBRABAN/CNAB
            segmentoP.Append("01");                                            // 007         Código do movimento remessa
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));       // 008         Agência beneficiária
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));// 009         Dígito verificador - Agência
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));        // 010         Proprietário do serviço
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));  // 011         Dígito verificador - conta
            segmentoP.Append(" ");                                             // 012         Brancos
            // Right-aligned with zero padding, so a short NossoNumero gets zeros on the left, not
            // the right.
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 8, "0", AlinhametoValor.Direita));        //  013         Nosso número               
            segmentoP.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));                // 015         Uso exclusivo FEBRABAN/CNAB                        
            // Carteira "41" marks the slip as pledged (2); any other value is simple collection
            // (1).
            if (boleto.Carteira == "41")            //41 = Vinculada
                segmentoP.Append("2");              //2=Caucionada
            else
                segmentoP.Append("1");              //1=Cobrança Simples

            segmentoP.Append("1");                              // 017         Cobrança Com Registro
            segmentoP.Append("2");                              // 018         Carteira Cobrança Direta
            segmentoP.Append("2");                              // 019         Emissão do Boleto = cliente
            segmentoP.Append("2");                              // 020         Distribuição = cliente
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));    // 021         Número da Duplicata
            segmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);  // 023         Vencimento                        
            // Money goes out as an integer count of cents in 15 digits. For example, 123.45
            // becomes 12345, giving 000000000012345. A value with more than two decimals keeps the
            // fraction, which the "0" pattern rounds.
            segmentoP.AppendFormat("{0:000000000000000}", boleto.Valor * 100);   // 024         Valor título
            segmentoP.Append("00000");                          // 025         Agência Cobradora - deixar zeros
            segmentoP.Append(" ");                              // 026         Uso exclusivo FEBRABAN/CNAB
            segmentoP.Append("02");                             // 027         Espécie do título
            // A blank Aceite defaults to "N" and is written back to the slip. Aceite must be
            // exactly one character to keep the line at 240 columns.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            segmentoP.Append(boleto.Aceite); // 028         Aceite do título
            segmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);          // 029         Data da emissão do título
            // Interest is charged only for codes 1 and 2 with a positive rate. Otherwise code 3
            // (waive) is written with a zero date and a zero amount. Interest starts the day after
            // the due date.
            if (boleto.JurosMora > 0 && (boleto.CodigoJurosMora == 1 || boleto.CodigoJurosMora == 2))
            {
                //Cobrar Juros
                segmentoP.Append(boleto.CodigoJurosMora);           // 030         Código do juros
                segmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); // 031         Data juros            
                if (boleto.CodigoJurosMora == 1)
                {
                    // Code 1 turns a monthly percentage into a daily amount in currency: value ×
                    // rate / 100 / 30, rounded to 2 places. For example, 1000.00 at 3% gives 1.00
                    // per day, written as 100. JurosMora on the slip is left as it was.
                    var jurosMoraValor = ConversorHelper.Round(((boleto.Valor * boleto.JurosMora / 100) / 30), 2);
                    segmentoP.AppendFormat("{0:000000000000000}", jurosMoraValor * 100);  // 032         Juros mora por dia/taxa
                }
                else
                {
                    segmentoP.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);  // 032         Juros mora por dia/taxa      
                }
            }
            else
            {
                //Não Cobrar Juros
                segmentoP.Append("3");                              // 030         Código do juros - 3 = Dispensar Juros
                segmentoP.Append("00000000");                       // 031         Data juros
                segmentoP.Append("000000000000000");                // 032         Juros mora por dia/taxa
            }
            //Desconto - A data do desconto, deve ser menor que a data Vencimento
            //Ex.: Considerar a data de vencimento como data limite do desconto.
            segmentoP.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita)); // 033         Código do Desconto
            if (boleto.CodigoDesconto > 0)
            {
                // The discount deadline is always the due date itself.
                segmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);   // 034         Data Desconto
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        // Code 1 is a fixed amount, written in cents.
                        segmentoP.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadeValor * 100));  // 035         Valor/Percentual a ser concedido            
                        break;
                    case 2:
                        // Code 2 is a percentage with two implied decimals. For example, 5% is
                        // written as 500.
                        segmentoP.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadePercentual * 100));  // 035         Valor/Percentual a ser concedido            
                        break;
                    case 3:
                        // Code 3 is a daily anticipation discount: value × rate / 100 / 30,
                        // rounded to cents. For example, 1500.00 at 2% gives 1.00, written as 100.
                        segmentoP.AppendFormat("{0:000000000000000}", (ConversorHelper.Round(boleto.Valor * boleto.DescontoAntecipacao / 100 / 30, 2) * 100));  // 035         Valor/Percentual a ser concedido            
                        break;
                    case 5:
                        // Code 5 is a daily percentage: the monthly rate over 30, rounded to two
                        // places. For example, 3% gives 0.10, written as 10.
                        segmentoP.AppendFormat("{0:000000000000000}", (ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100));  // 035         Valor/Percentual a ser concedido
                        break;
                }
            }
            else
            {
                segmentoP.Append("00000000");                       // 034         Data Desconto
                segmentoP.Append("000000000000000");                // 035         Valor/Percentual a ser concedido 
            }

            segmentoP.Append("000000000000000");                // 036         Valor do IOF a ser recolhido
            segmentoP.AppendFormat("{0:000000000000000}", (ConversorHelper.Round(boleto.ValorAbatimento, 2) * 100));    // 037         Valor do abatimento
            segmentoP.Append(FuncoesHelper.FormataCampo(" ", 25, " ", AlinhametoValor.Esquerda));                // 038         Seu Número
            //Protesto
            if (boleto.Protesto)
            {
                // CodigoProtesto must be a single digit, and NumeroDiasProtesto must be at most 99
                // to fit two columns.
                segmentoP.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita)); // 039         Código para protesto
                segmentoP.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); // 040         Número de dias para protesto
            }
            else
            {
                segmentoP.Append("3");                              // 039         Código para protesto - 3 = Não cobrar
                segmentoP.Append("00");                             // 040         Número de dias para protesto
            }
            segmentoP.Append("2");                              // 041         Código para baixa / devolução - 1 = Baixar em 20 dias || 2 = Não baixar / Não devolver
            segmentoP.Append("   ");                            // 042         Número de dias para baixa/devolução - Desuso
            segmentoP.Append("09");                             // 043         Código da Moeda
            segmentoP.Append("0000000000");                     // 044         Uso exclusivo FEBRABAN/CNAB
            segmentoP.Append(" ");                              // 045         Uso exclusivo FEBRABAN/CNAB            

            #endregion Registro Detalhe - Segmento P

            return segmentoP.ToString();
        }

        /// <summary>
        /// Segment Q holds the payer, and the guarantor when one is named. The payer's name,
        /// address, district and city are upper-cased.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder segmentoQ = new StringBuilder();


            sequencial++;

            #region Registro Detalhe - Segmento Q

            segmentoQ.AppendFormat("{0:000}", boleto.NumeroBanco);          //  001         Código do Banco
            segmentoQ.Append("0001");                                          //  002         Lote de serviço
            segmentoQ.Append("3");                                             //  003         Tipo de registro
            segmentoQ.AppendFormat("{0:00000}", sequencial);                   //  004         Nº sequencial do reg. Lote
            segmentoQ.Append("Q");                                             //  005         Cód. Segmento do reg. detalhe
            segmentoQ.Append(" ");                                             //  006         Uso exclusivo FEBRABAN/CNAB
            segmentoQ.Append("01");                                            //  007         Código do movimento remessa
            segmentoQ.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");                   //  008         Tipo de inscrição do sacado
            segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));    //  009         Nº de inscrição do sacado
            segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());  //  010         Nome do sacado
            // Street, number and complement are joined by spaces and trimmed, so empty parts leave
            // no leading or trailing blanks.
            segmentoQ.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //  011         Endereço do sacado
            segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());           //  012         Bairro do sacado
            // SomenteNumeros leaves only digits, so a CEP typed with a hyphen still fits the 8
            // columns.
            segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));     //  013         CEP do sacado
            segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());        //  014         Cidade do sacado
            segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));       //  015         UF do sacado
            //Avalista
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                // Unlike the payer rule, the guarantor type splits at under 14 characters. A null
                // document gives "2".
                segmentoQ.Append(boleto.Aval_CPFCNPJ?.Length < 14 ? "1" : "2");  //  016         Tipo de inscrição do sacador avalista
                segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));                    //  017         Nº de inscrição do sacador avalista
                segmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));   //  018         Nome do sacador avalista
            }
            else
            {
                segmentoQ.Append(FuncoesHelper.FormataCampo(" ", 16, " ", AlinhametoValor.Direita));                //  016         Tipo e Nº de inscrição do sacador avalista
                segmentoQ.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));               //  018         Nome do sacador avalista
            }
            segmentoQ.Append("000");                                           //  019         Código compensação do sacador/avalista
            segmentoQ.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Esquerda));                //  020         Brancos

            #endregion Registro Detalhe - Segmento Q

            return segmentoQ.ToString();
        }

        /// <summary>
        /// Segment R is written only for slips with a positive Multa. It always declares a
        /// percentage fine starting the day after the due date.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder segmentoR = new StringBuilder();


            sequencial++;

            #region Registro Detalhe - Segmento R

            segmentoR.AppendFormat("{0:000}", boleto.NumeroBanco);  //  001        Código do Banco
            segmentoR.Append("0001");                                  //  002        Lote de serviço
            segmentoR.Append("3");                                     //  003        Tipo de registro
            segmentoR.AppendFormat("{0:00000}", sequencial);           //  004        Nº sequencial do reg. Lote
            segmentoR.Append("R");                                     //  005        Cód. Segmento do reg. detalhe
            segmentoR.Append(" ");                                     //  006        Uso exclusivo FEBRABAN/CNAB
            segmentoR.Append("01");                                    //  007        Código do movimento remessa

            segmentoR.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));    //  008        Zeros
            segmentoR.Append("2");  //  059  Código Multa 2 = Percentual
            segmentoR.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));            //  060  Data Multa
            // The percentage is sent with two implied decimals. For example, a 2% fine becomes
            // 200.
            segmentoR.AppendFormat("{0:000000000000000}", boleto.Multa * 100);   //  061  Valor ou Percentual Multa
            segmentoR.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));    //  062        Brancos
            segmentoR.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));     //  063        Zeros
            segmentoR.Append(" ");                                     //  064        Brancos
            segmentoR.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Esquerda));
            segmentoR.Append(" ");
            segmentoR.Append("0");
            segmentoR.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));       //  068        Uso exclusivo FEBRABAN/CNAB                        

            #endregion Registro Detalhe - Segmento R

            return segmentoR.ToString();
        }

        /// <summary>
        /// Batch trailer. The record count is the detail records plus this batch's header and
        /// trailer. For example, 3 slips without a fine give 6 + 2 = 8.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder trailer = new StringBuilder();

            #region Registro Trailler de Lote

            trailer.AppendFormat("{0:000}", boleto.NumeroBanco);         // 01          Código do Banco
            trailer.Append("0001");                                     // 02          Lote de serviço
            trailer.Append("5");                                        // 03          Tipo de registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));                // 04        Uso exclusivo FEBRABAN/CNAB
            trailer.AppendFormat("{0:000000}", sequencial + 2);      // 05        Quantidade de registros
            trailer.Append("000000");                                    // 06        Quantidade Títulos em Carteira
            trailer.Append("00000000000000000");                        // 07        Valor total dos títulos em carteiras
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));     // 08        Quantidade Títulos em Cobrança
            trailer.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));    // 09        Valor títulos em Cobrança
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));     // 10        Quantidade Títulos p/ Descontos
            trailer.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));    // 11        Valor Títulos p/ Descontos
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));     // 12        Quantidade Títulos da Cobrança Vendor
            trailer.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));    // 13        Valor Títulos da Cobrança Vendor
            trailer.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));                // 14        Nº do aviso de lançamento
            trailer.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Direita));   // 15        Uso exclusivo FEBRABAN/CNAB
            #endregion Registro Trailler de Lote

            return trailer.ToString();
        }

        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder trailer = new StringBuilder();

            #region Registro Trailler

            trailer.AppendFormat("{0:000}", boleto.NumeroBanco);   // 01          Código do Banco
            trailer.Append("9999");                               // 02          Lote de serviço
            trailer.Append("9");                                  // 03          Tipo de registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));          // 04                        Uso exclusivo FEBRABAN/CNAB
            trailer.Append("000001");                             // 05          Qtde de Lotes do arquivo
            // Adds the file header and trailer to the batch's count: detail records + 4. For
            // example, 6 details give 10.
            trailer.AppendFormat("{0:000000}", sequencial + 4);  // 06          Qtde de registros do arquivo
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));           // 07          Qtde de Contas p/Conc.(Lotes)
            trailer.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));         // 08                  Uso exclusivo FEBRABAN/CNAB                         
            #endregion Registro Trailler

            return trailer.ToString();
        }
    }
}
