using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Bradesco.Layouts
{
    /// <summary>
    /// Cod 237-7
    /// </summary>
    internal class CNAB240
    {
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Returns the name, extension and full content, and the directory when the file was saved.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            var arquivo = new MV_Arquivo();

            try
            {
                // primeiroBoleto supplies the bank, company and account data for the headers,
                // trailers and Finnet file name. It is null when Boletos is empty, and the Finnet
                // name and GerarRemessa then fail. The exception is rethrown below with the same
                // message.
                var primeiroBoleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The system name carries only day and month plus a fixed 01, so two files
                        // generated on the same day get the same name.
                        arquivo.Nome = string.Format("CB{0:ddMM}01.REM", DateTime.Now);
                        arquivo.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        // Bank number padded to three digits, Finnet account, date as ddMMyy, then
                        // SequencialCobrancaFinnet. Any TipoArquivo not listed leaves Nome and
                        // Extensao unset.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", primeiroBoleto.NumeroBancoNomenclaturaFinnet,
                                                                                         primeiroBoleto.ContaCedenteNomenclaturaFinnet,
                                                                                         DateTime.Now,
                                                                                         _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                arquivo.Conteudo = GerarRemessa(primeiroBoleto);

                // The file goes to disk only on request. Diretorio stays unset otherwise, and the
                // content is still returned.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception e)
            {
                // The message and original exception are kept. Only the exception type becomes the
                // base Exception.
                throw new Exception(e.Message, e);
            }

            return arquivo;
        }

        /// <summary>
        /// Record order is fixed: file header, batch header, details, batch trailer, file trailer.
        /// Each one ends with a line break.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            var remessa = new StringBuilder();

            var sequencial = 0;

            remessa.AppendLine(GerarHeader(boleto));

            remessa.AppendLine(GerarHeaderLote(boleto));

            // Append is used rather than AppendLine because each detail record already ends with
            // its own line break. GerarDetalhe passes sequencial by ref so the trailers below see
            // the final count.
            remessa.Append(GerarDetalhe(ref sequencial));

            remessa.AppendLine(GerarTrailerLote(boleto, sequencial));

            remessa.AppendLine(GerarTrailer(boleto, sequencial));

            return remessa.ToString();
        }

        /// <summary>
        /// The file header uses lote 0000 and record type 0. The sequential file number is always
        /// zeros and the layout version is 084.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            var remessa = new StringBuilder();

            //001 - Código do banco na compensação
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Lote de serviço
            remessa.Append("0000");

            //001 - Registro header de arquivo
            remessa.Append("0");

            //009 - Uso exclusivo FEBRABAN / CNAB
            remessa.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));

            //001 - Tipo de inscrição da empresa: 1 = CPF, 2 = CNPJ
            remessa.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");

            //014 - Número de inscrição da empresa
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));

            //020 - Código do convênio no banco
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, "0", AlinhametoValor.Direita));

            //005 - Agência mantenedora da conta
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));

            //001 - DV da agência
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));

            //012 - Número da conta corrente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));

            //001 - DV da conta corrente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));

            //001 - DV da agência/conta
            remessa.Append(" ");

            //030 - Nome da Empresa / Cedente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));

            //030 - Nome do Banco
            remessa.Append(FuncoesHelper.FormataCampo("BRADESCO", 30, " ", AlinhametoValor.Esquerda));

            //010 - Uso exclusivo FEBRABAN / CNAB
            remessa.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));

            //001 - Código Remessa/Retorno > 1 Remessa
            remessa.Append("1");

            //008 - Data de Geração - DDMMAAAA
            remessa.AppendFormat("{0:ddMMyyyy}", DateTime.Now);

            //006 - Hora de Geração - HHMMSS
            remessa.AppendFormat("{0:HHmmss}", DateTime.Now);

            //006 - Número seqüencial do arquivo
            remessa.Append("000000");

            //003 - Versão do layout do arquivo
            remessa.Append("084");

            //005 - Unidade de densidade de gravação do arquivo
            remessa.Append("06250");

            //069 - Uso exclusivo FEBRABAN / CNAB
            remessa.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return remessa.ToString();
        }

        /// <summary>
        /// Only one batch, 0001, is ever written. The detail records and the batch trailer repeat
        /// that number, and the file trailer reports one batch.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            var remessa = new StringBuilder();

            //001 - Código do banco na compensação
            remessa.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Lote de serviço
            remessa.Append("0001");

            //001 - Registro header de arquivo
            remessa.Append("1");

            //001 - Tipo de operação
            remessa.Append("R");

            //002 - Tipo de serviço
            remessa.Append("01");

            //002 - Forma de lançamento
            remessa.Append("  ");

            //003 - Número da versão do layout do lote
            remessa.Append("042");

            //001 - Uso exclusivo FEBRABAN / CNAB
            remessa.Append(" ");

            //001 - Tipo de inscrição da empresa: 1 = CPF, 2 = CNPJ
            remessa.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");

            //015 - Número de inscrição da empresa
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));

            //020 - Código do convênio no banco
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, "0", AlinhametoValor.Direita));

            //005 - Agência mantenedora da conta
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));

            //001 - DV da agência
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));

            //012 - Número da conta corrente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));

            //001 - DV da conta corrente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));

            //001 - DV da agência/conta
            remessa.Append(" ");

            //030 - Nome da Empresa / Cedente
            remessa.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));

            //080 - Mensagem 1 e 2
            remessa.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));

            //008 - Número remessa/retorno > Número seqüencial utilizado para identificar a remessa. Serve para ordenar as remessas (ex. primeira remessa do mês; segunda remessa; terceira; (....); centésima remessa etc
            remessa.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);

            //008 - Data de Geração - DDMMAAAA
            remessa.AppendFormat("{0:ddMMyyyy}", DateTime.Now);

            //008 - Data de crédito - DDMMAAAA
            remessa.Append("00000000");

            //033 - Uso exclusivo FEBRABAN / CNAB
            remessa.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return remessa.ToString();
        }

        /// <summary>
        /// Slips are written in the order of Boletos. Each one always gets P and Q, and R is added
        /// only when a fine applies.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            var detalhe = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));

                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                // Segment R is written only when Multa is positive, so a slip yields two or three
                // detail records. The running sequencial count, and with it both trailer totals,
                // depends on this choice.
                if (boleto.Multa > 0)
                    detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Emits movement 01, which is the entry of a new slip. Several fields fixed here are
        /// constants for every slip.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            var detalhe = new StringBuilder();

            // sequencial is shared by P, Q and R through ref and incremented before it is written,
            // so records are numbered from 00001 onward with no gaps. The trailers rely on its
            // final value being the exact detail record count.
            sequencial++;

            //001 - Código do banco na compensação do lote
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Lote de serviço
            detalhe.Append("0001");

            //001 - Tipo de registro: Registro detalhe
            detalhe.Append("3");

            //005 - Nº do registro sequencial dentro do lote
            detalhe.AppendFormat("{0:00000}", sequencial);

            //001 - Cód. de segmento do registro detalhe
            detalhe.Append("P");

            //001 - Uso exclusivo FEBRABAN / CNAB
            detalhe.Append(" ");

            //002 - Código de movimento de remessa
            detalhe.Append("01"); //01 - Entrada de títulos

            //005 - Agência mantenedora da conta
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));

            //001 - DV da agência
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));

            //012 - Número da conta corrente
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));

            //001 - DV da conta corrente
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));

            //001 - DV da agência/conta
            detalhe.Append(" ");

            //003 - Número da Carteira
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita));

            //005 - Código da Agência Cobradora
            detalhe.Append("00000");

            //012 - NOSSO NÚMERO – 13 (SEM DIGITO)
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));

            //001 - Cód. Carteira: 1-Cobrança Simples
            detalhe.Append("1");

            //001 - CÓDIGO DE COBRANÇA: 1-Com registro; 2-Sem registro
            detalhe.Append(boleto.Registro ? "1" : "2");

            //001 - TIPO DE DOCUMENTO
            detalhe.Append("1"); //1-Tradicional

            //001 - Quem emitirá o boleto: 1-Banco/2-Cliente
            switch (boleto.Emitente)
            {
                // Cedente writes "2" twice and Banco writes "1" twice, so this single switch fills
                // two one-character positions. Any other Emitente value appends nothing and shifts
                // every later field, so each record must keep exactly 240 columns.
                case Emitente.Cedente:
                    detalhe.Append("2");
                    detalhe.Append("2");
                    break;

                case Emitente.Banco:
                    detalhe.Append("1");
                    detalhe.Append("1");
                    break;
            }

            //015 - Número do Documento / Número da Fatura: 10 caracteres alfanumérico, 15 caracteres alfanumérico para layout CNAB240
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));

            //008 - DATA DE VENCIMENTO: (DDMMAAAA)
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);

            //015 - VALOR DO TITULO
            detalhe.AppendFormat("{0:000000000000000}", boleto.Valor * 100);

            //005 - AGÊNCIA ENCARREGADA DA COBRANÇA: Agência onde o boleto será pago (local de pagamento)
            detalhe.Append("00000");

            //001 - UF EMPRESA COBRADORA
            detalhe.Append(" ");

            //002 - Espécie do documento
            detalhe.Append("02");  //02 - DUPLICATA

            //001 - ACEITE: Aceite do título. Visa obter do sacado o reconhecimento da existência do título que está sendo encaminhado para pagamento. A = Aceito; N  = Não Aceito
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";

            detalhe.Append(boleto.Aceite);

            //008 - DATA DE EMISSÃO: DDMMAAAA
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);

            //001 - CÓDIGO DE JUROS DE MORA: 
            //1 - Valor por Dia – R$
            //2 - Taxa Mensal – %
            //3 - Isento

            //A cobrança de JUROS DE MORA começa sempre no dia do vencimento. Se, por opção do cedente, a cobrança de juros de mora for iniciar em outra data, deve ser informada - neste campo da remessa - a sua modalidade 
            //A instrução de JUROS DE MORA enviada em remessa é destinada somente a títulos NÃO registrados.
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3; //Sem Juros

            if (boleto.JurosMora > 0)
            {
                // The interest date is sent as zeros. Code 1 turns the percentage into the daily
                // amount the slip prints (150.75 at 2 gives 3.02, written as 302); other codes
                // write JurosMora in cents.
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));

                detalhe.Append("00000000");

                if (boleto.CodigoJurosMora == 1)
                    detalhe.AppendFormat("{0:000000000000000}", (boleto.Valor * boleto.JurosMora / 100).Round(2) * 100);
                else
                    detalhe.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
            }
            else
            {
                //Sem juros de mora
                detalhe.Append("3");

                detalhe.Append("00000000");

                detalhe.Append("000000000000000");
            }

            //001 - CÓDIGO DE DESCONTO 1:
            //0 - Sem desconto
            //1 - Valor Fixo Até a Data Informada
            //2 - Percentual Até a Data Informada
            //3 - Valor por Antecipação por Dia Corrido
            //4 - Valor por Antecipação por Dia Útil
            //5 - Percentual sobre o Valor Nominal do Título até a Data informada 
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));

            // The discount date is always the due date, and any code not handled below writes no
            // amount, which shifts the record.
            if (boleto.CodigoDesconto > 0)
            {
                //008 - DATA DE DESCONTO 1: 
                detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);

                //015 - VALOR/PERCENTUAL A SER CONCEDIDO: 
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        detalhe.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;

                    case 2:
                        // The percentage is multiplied by 100, so 2.5 percent is written as
                        // 000000000000250.
                        detalhe.AppendFormat("{0:000000000000000}", (boleto.DescontoPontualidadePercentual * 100));
                        break;

                    case 3:
                    case 4:
                        // Codes 3 and 4 turn the monthly percentage into a daily amount. For
                        // example, Valor 1000.00 with DescontoAntecipacao 3 gives 30.00 a month,
                        // 1.00 a day, written as 000000000000100.
                        detalhe.AppendFormat("{0:000000000000000}", (((boleto.Valor * boleto.DescontoAntecipacao / 100) / 30).Round(2) * 100));
                        break;

                    case 5:
                        // Code 5 writes a daily percentage, not an amount, derived from
                        // DescontoAntecipacao over 30 days. For example, 3 gives 0.10, written as
                        // 000000000000010.
                        detalhe.AppendFormat("{0:000000000000000}", ((boleto.DescontoAntecipacao / 30).Round(2) * 100));
                        break;
                }
            }
            else
            {
                //008 - DATA DE DESCONTO 1: 
                detalhe.Append("00000000");

                //015 - VALOR/PERCENTUAL A SER CONCEDIDO: 
                detalhe.Append("000000000000000");
            }

            //015 - Valor do IOF
            detalhe.Append("000000000000000");

            //015 - Valor do Abatimento
            detalhe.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento.Round(2) * 100);

            //025 - Código da Empresa / Identificação do Título na Empresa
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));

            //001 - Código para protesto
            //1 - Protestar Dias Corridos
            //2 - Protestar Dias Úteis
            //3 - Não Protestar
            //4 - Protestar Dias Corridos (12)* 
            //5 - Protestar Dias Úteis (12)*
            //8 - Protestar Antecipadamente (7)
            if (boleto.Protesto)
            {
                // CodigoProtesto is only used when Protesto is true, and only its first digit
                // fits. Otherwise code 3 with 00 days is written.
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));

                //002 - Dias para Protesto
                detalhe.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                detalhe.Append("3"); //Sem Protesto

                detalhe.Append("00");
            }

            //001 - Código para baixa/devolução
            //1 - Baixar/Devolver (21)
            //2 - Não baixar/Não devolver (21)
            detalhe.Append("1"); //Baixar/Devolver

            //003 - Número de Dias para Baixa/Devolução
            detalhe.Append("060"); //60 dias corridos

            //002 - Código da Moeda
            //09 - Real
            detalhe.Append("09");

            //010 - Nº do Contrato da Operação de Crédito
            detalhe.Append("0000000000");

            //001 - Uso exclusivo FEBRABAN/CNAB
            detalhe.Append(" ");

            return detalhe.ToString();
        }

        /// <summary>
        /// Segment Q carries payer and guarantor data. Text fields are upper-cased after padding,
        /// and the state is kept as given.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            var detalhe = new StringBuilder();

            sequencial++;

            //001 - Código do banco na compensação do lote
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Lote de serviço
            detalhe.Append("0001");

            //001 - Tipo de registro: Registro detalhe
            detalhe.Append("3");

            //005 - Nº do registro sequencial dentro do lote
            detalhe.AppendFormat("{0:00000}", sequencial);

            //001 - Cód. de segmento do registro detalhe
            detalhe.Append("Q");

            //001 - Uso exclusivo FEBRABAN / CNAB 
            detalhe.Append(" ");

            //002 - Código de movimento de remessa
            detalhe.Append("01"); //01 - Entrada de títulos

            //001 - Tipo de inscrição do sacado
            detalhe.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");

            //015 - Número de inscrição do sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));

            //040 - Nome do sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());

            //040 - Endereço do Sacado
            var endereco = boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento;
            
            detalhe.Append(FuncoesHelper.FormataCampo(endereco.Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());

            //015 - Bairro do Sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());

            //008 - CEP do Sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));

            //015 - Cidade do Sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());

            //002 - UF do Sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            //001 - Tipo de inscrição Sacador/Avalista: 0 (ausência de Sacador/Avalista), 1 = CPF, 2 = CNPJ
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                detalhe.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");

                //015 - Número de inscrição do Sacador Avalista
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));

                //040 - Nome do Sacador Avalista
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            }
            else
            {
                detalhe.Append("0");

                detalhe.Append("000000000000000");

                detalhe.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda));
            }

            //003 - Código do Banco Correspondente na compensação
            detalhe.Append("000");

            //028 - Uso exclusivo FEBRABAN / CNAB
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return detalhe.ToString();
        }

        /// <summary>
        /// The R segment sends only the fine. The fine code is fixed at 2, percentage, dated on the
        /// due date, so Multa is a percentage such as 2 for 2 percent.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            var detalhe = new StringBuilder();

            sequencial++;

            //001 - Código do banco na compensação do lote
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Lote de serviço
            detalhe.Append("0001");

            //001 - Tipo de registro: Registro detalhe
            detalhe.Append("3");

            //005 - Nº do registro sequencial dentro do lote
            detalhe.AppendFormat("{0:00000}", sequencial);

            //001 - Cód. de segmento do registro detalhe
            detalhe.Append("R");

            //001 - Uso exclusivo FEBRABAN / CNAB 
            detalhe.Append(" ");

            //002 - Código de movimento de remessa
            detalhe.Append("01"); //01 - Entrada de títulos

            //048 - Informações de Multa
            detalhe.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));

            //001 - Código da Multa: 2 = Percentual
            detalhe.Append("2");

            //008 - Data da Multa DDMMAAAA
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);

            //015 - Valor/Percentual a ser aplicado
            detalhe.AppendFormat("{0:000000000000000}", boleto.Multa * 100);

            //110 - BRANCOS
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));

            //ZEROS - 16
            detalhe.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));

            //001 - BRANCOS - 1
            detalhe.Append(" ");

            //ZEROS - 12
            detalhe.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));

            //002 - BRANCOS - 2
            detalhe.Append("  ");

            //001 - Código de Recusa
            detalhe.Append("2");

            //009 - BRANCOS - 9
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            return detalhe.ToString();
        }

        /// <summary>
        /// The value totals and title counts are written as zeros. soma is computed but never
        /// written.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            var trailerLote = new StringBuilder();

            var soma = _remessaBoleto.Boletos.Sum(x => x.Valor).Round(2);

            //001 - Código do banco na compensação do lote
            trailerLote.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Código do lote: igual registro header lote
            trailerLote.Append("0001");

            //001 - Tipo de registro: Registro trailler do lote
            trailerLote.Append("5");

            //009 - Uso exclusivo FEBRABAN / CNAB
            trailerLote.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            //006 - Quantidade de registros do lote
            trailerLote.AppendFormat("{0:000000}", sequencial + 2);

            //006 - Quantidade de títulos em cobrança
            trailerLote.Append("000000");

            //017 - Valor total dos títulos em carteiras
            trailerLote.Append("00000000000000000");

            //006 - Quantidade de títulos em cobrança
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));

            //017 - Valor total dos títulos em carteiras
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));

            //006 - Quantidade de títulos
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));

            //017 - Valor total dos títulos em carteiras
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));

            //006 - Quantidade de títulos
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));

            //017 - Valor total dos títulos em carteiras
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));

            //008 - Aviso lançamento
            trailerLote.Append("00000000");

            //117 - Uso exclusivo FEBRABAN / CNAB
            trailerLote.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));

            return trailerLote.ToString();
        }

        /// <summary>
        /// Lote 9999 and record type 9 mark the file trailer.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            var trailer = new StringBuilder();

            //001 - Código do banco na compensação do lote
            trailer.AppendFormat("{0:000}", boleto.NumeroBanco);

            //004 - Lote de serviço
            trailer.Append("9999");

            //001 - Tipo de registro: Registro trailler do arquivo
            trailer.Append("9");

            //009 - Uso exclusivo FEBRABAN / CNAB
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));

            //006 - Quantidade de lotes no arquivo
            trailer.Append("000001");

            //006 - Quantidade de registros no arquivo
            trailer.AppendFormat("{0:000000}", sequencial + 4);

            //006 - Uso exclusivo FEBRABAN / CNAB
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));

            //205 - Uso exclusivo FEBRABAN / CNAB
            trailer.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return trailer.ToString();
        }
    }
}
