using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Sicoob.Layouts
{
    /// <summary>
    /// Builds one remittance file in the 240-column layout: a file header, one batch header, P/Q
    /// and optional R segments per slip, a batch trailer and a file trailer.
    /// </summary>
    internal class CNAB240
    {
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();
            try
            {
                // Only the first slip supplies the file name, bank code, issuer and account data
                // for every header and trailer; an empty list leaves this null and the name or
                // header step throws.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();
                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The date part is only the day of month (for example "07"); the month
                        // comes from MesArquivo. If TipoArquivo matches neither case, Nome and
                        // Extensao stay unset.
                        arquivo.Nome = string.Format("{0}{1}{2:dd}.REM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), FuncoesHelper.MesArquivo(), DateTime.Now);
                        arquivo.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }
                arquivo.Conteudo = GerarRemessa(boleto);
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Rewraps any failure with the same message and the original as inner exception,
                // so callers see one exception type whatever step failed.
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder remessa = new StringBuilder();
            // Counts detail records only; the headers are not included, which is why the trailers
            // add fixed offsets to it.
            int numeroSequencia = 0;
            remessa.AppendLine(GerarHeader(boleto));
            remessa.AppendLine(GerarHeaderLote(boleto));
            // Append, not AppendLine, because each segment already ends with its own line break.
            remessa.Append(GerarDetalhe(ref numeroSequencia));
            remessa.AppendLine(GerarTrailerLote(boleto, numeroSequencia));
            // Both trailers get the same detail count; each adds its own offset for the records it
            // must include.
            remessa.AppendLine(GerarTrailer(boleto, numeroSequencia));
            return remessa.ToString();
        }

        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder header = new StringBuilder();
            header.AppendFormat("{0:000}", boleto.NumeroBanco);
            header.Append("0000"); //Lote
            header.Append("0"); //Registro Header
            header.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); //Reservado (Uso Banco)
            // A document of 11 digits or fewer is treated as CPF (1), anything longer as CNPJ (2);
            // a null document also yields "2" because the lifted comparison is false.
            header.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2"); //Empresa Emissora de Cobrança
            // The file header carries the document in 14 positions, while the batch header below
            // uses 15.
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //CNPJ do Cliente
            header.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda)); //Em Branco
            header.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //Agencia Cliente
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)); //Digito Agencia
            header.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita)); //Conta Cliente
            header.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Digito da Conta
            header.Append("0"); //Digito da Agencia e Conta
            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //Nome do Cliente
            header.Append(FuncoesHelper.FormataCampo("SICOOB", 30, " ", AlinhametoValor.Esquerda)); //Nome do Banco
            header.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //Reservado (Uso Banco)
            header.Append("1"); //Código de Remessa
            // DateTime.Now is read separately for the date and for the time, so the two fields can
            // straddle a midnight tick.
            header.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //Data da Remessa
            header.AppendFormat("{0:HHmmss}", DateTime.Now); //Hora da Remessa
            header.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo); //Seq. Arquivo Remêssa
            header.Append("081"); //No. Layout do Arquivo
            header.Append("00000"); //Densidade de Gravação
            header.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita)); //Reservado (Uso Banco)
            return header.ToString();
        }

        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder headerLote = new StringBuilder();
            headerLote.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            headerLote.Append("0001"); //Número do Lote
            headerLote.Append("1"); //Tipo de Registro
            headerLote.Append("R"); //Tipo de Operação
            headerLote.Append("01"); //Tipo de Serviço
            headerLote.Append("  "); //Área exclusiva FEBRABAN/CNAB
            headerLote.Append("040"); //Núm. da versão do layout do Arquivo
            headerLote.Append(" "); //Área exclusiva FEBRABAN/CNAB
            headerLote.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2"); //Empresa Emissora de Cobrança
            // 15 positions here, against 14 in the file header, keep this record aligned to its
            // own layout.
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)); //CNPJ do Cliente
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda)); //Em Branco
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //Agencia Cliente
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)); //Digito Agencia
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita)); //Conta Cliente
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Digito da Conta
            headerLote.Append(" "); //Área exclusiva FEBRABAN/CNAB
            headerLote.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); //Nome do Cliente
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita)); //Mensagem 1 / Mensagem 2
            headerLote.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo); //Seq. Arquivo Remêssa
            headerLote.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //Data da Remessa
            headerLote.Append("00000000"); //Data do Crédito
            headerLote.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita)); //Área exclusiva FEBRABAN/CNAB
            return headerLote.ToString();
        }

        /// <summary>
        /// Every segment takes the next number from the shared counter, so numbering runs 1..n
        /// across all slips in emission order.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));
                // The R segment exists only to carry the fine, so slips without a fine contribute
                // two records instead of three.
                if (boleto.Multa > 0)
                    detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }
            return detalhe.ToString();
        }

        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalheSegmentoP = new StringBuilder();
            // Incremented before writing, so the first P segment is record 00001 of the batch.
            sequencial++;
            detalheSegmentoP.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            detalheSegmentoP.Append("0001"); //Número do Lote
            detalheSegmentoP.Append("3"); //Tipo de Registro
            detalheSegmentoP.AppendFormat("{0:00000}", sequencial); //Número de Registro no Lote
            detalheSegmentoP.Append("P"); //Tipo de movimento
            detalheSegmentoP.Append(" "); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoP.Append("01"); //Código de Movimento Remessa
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita)); //Agencia Cliente
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda)); //Digito Agencia
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita)); //Conta Cliente
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //Digito da Conta
            detalheSegmentoP.Append(" "); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 10, "0", AlinhametoValor.Direita)); //Nosso Número
            detalheSegmentoP.Append("01"); //Código da carteira - 01-Carteira Simples
            if (boleto.Registro)
                detalheSegmentoP.Append("01"); //Código do Movimento Remessa - 01-Entrada Boleto
            else
                detalheSegmentoP.Append("02"); //Código do Movimento Remessa - 02-Pedido de Baixa de Boleto
            detalheSegmentoP.Append("1"); //Código de Cobrança - 1-Com Registro
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(" ", 5, " ", AlinhametoValor.Esquerda)); //Carteira de Variação
            detalheSegmentoP.Append("1"); //Carteira de forma de emissão - 1-Cobrança registrada emitida pelo Beneficiário
            detalheSegmentoP.Append("0"); //Código de Distribuição do Boleto
            detalheSegmentoP.Append(" "); //Tipo de Documento
            // Writes two identical digits for Cedente (2) or Banco (1); any other Emitente writes
            // nothing and shifts every later column by two.
            if (boleto.Emitente == UtilBoleto.Emitente.Cedente)
            {
                detalheSegmentoP.Append("2");
                detalheSegmentoP.Append("2");
            }
            else if (boleto.Emitente == UtilBoleto.Emitente.Banco)
            {
                detalheSegmentoP.Append("1");
                detalheSegmentoP.Append("1");
            }
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda)); //Código do Documento                       
            detalheSegmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //Vencimento do boleto
            // Amounts are written in cents with no decimal point: 123.45 becomes 000000000012345.
            detalheSegmentoP.AppendFormat("{0:000000000000000}", boleto.Valor * 100); //Valor do Boleto
            detalheSegmentoP.Append("00000"); //Agência Encarregada da Cobranca
            detalheSegmentoP.Append(" "); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoP.Append("03"); //Espécie de Documento
            // Blank acceptance defaults to "N", and the default is stored back on the slip, so
            // later layouts see it too.
            if (string.IsNullOrWhiteSpace(boleto.Aceite)) boleto.Aceite = "N";
            detalheSegmentoP.Append(boleto.Aceite);
            detalheSegmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento); //Data de emissão do boleto
            if (boleto.JurosMora > 0) // Com Juros Mora 1-Valor | 2-Percentual
            {
                detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita)); //Código do Juros de Mora
                detalheSegmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); //Data do Juros de Mora
                // Code 1 turns the percentage into a per-day amount; JurosMora on the slip is
                // left as it was. Example: Valor 200.00 at 1% gives 2.00, written as
                // 000000000000200.
                if (boleto.CodigoJurosMora == 1)
                {
                    var jurosMoraValor = boleto.Valor * boleto.JurosMora / 100;
                    jurosMoraValor = ConversorHelper.Round(jurosMoraValor, 2);
                    detalheSegmentoP.AppendFormat("{0:000000000000000}", jurosMoraValor * 100); //1-Valor por Dia
                }
                else
                {
                    detalheSegmentoP.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100); //2-Taxa Mensal
                }
            }
            else // Sem Juros Mora 3-Isento
            {
                detalheSegmentoP.Append("0"); //Código do Juros de Mora
                detalheSegmentoP.Append("00000000"); //Data do Juros de Mora, no caso de isento a data deve ser preenchida com zeros
                detalheSegmentoP.Append("000000000000000"); //Juros de Mora no caso de isento deve ser preenchido com zeros
            }
            // The code is written before the branch, so a value of 0 still occupies this column
            // followed by the zero-filled date and value.
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita)); //Código do Desconto
            if (boleto.CodigoDesconto > 0)
            {
                detalheSegmentoP.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //Data do Desconto
                // Codes above 5 write the date but no value, leaving this record 15 columns short.
                switch (boleto.CodigoDesconto)
                {
                    case 1: //1-Valor fixo até a data informada
                        detalheSegmentoP.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100); //Valor/Percentual a ser concedido
                        break;

                    case 2: //2-Percentual até a data informada
                        detalheSegmentoP.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100); //Valor/Percentual a ser concedido
                        break;

                    case 3: //3-valor por antecipação por dia corrido
                    case 4: //4-valor por antecipação por dia útil
                        // Monthly percentage spread over 30 days: Valor 300.00 at 3% gives 9.00 a
                        // month, 0.30 a day, written as 000000000000030.
                        decimal antecipacao = ConversorHelper.Round(((boleto.Valor * boleto.DescontoAntecipacao) / 100) / 30, 2);
                        detalheSegmentoP.AppendFormat("{0:000000000000000}", antecipacao * 100); //Valor/Percentual a ser concedido
                        break;

                    case 5: //5-valor por antecipação por dia corrido
                        // Here DescontoAntecipacao is taken as a monthly amount, not a percentage:
                        // 15.00 gives 0.50 a day.
                        detalheSegmentoP.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100); //Valor/Percentual a ser concedido
                        break;
                }
            }
            else
            {
                detalheSegmentoP.Append("00000000"); //Data do Desconto
                detalheSegmentoP.Append("000000000000000"); //Valor/Percentual a ser concedido
            }
            detalheSegmentoP.Append("000000000000000"); //Valor do IOF
            detalheSegmentoP.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100); //Valor do Abatimento
            detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda)); //Código do Documento - Informação ao Cliente
            // An unset protest code is stored back as 3 on the slip before the branch below reads
            // it.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;
            if (boleto.Protesto)
            {
                detalheSegmentoP.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita)); //Código do Protesto
                detalheSegmentoP.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //Número de Dias para Protesto
            }
            else
            {
                detalheSegmentoP.Append("3"); //3-Não protestar
                detalheSegmentoP.Append("00"); //Número de Dias para Protesto
            }
            detalheSegmentoP.Append("0"); //Código para Baixa
            detalheSegmentoP.Append("   "); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoP.Append("09"); //Número do Registro nas Nova Moedas
            detalheSegmentoP.Append("0000000000"); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoP.Append(" "); //Área exclusiva FEBRABAN/CNAB
            return detalheSegmentoP.ToString();
        }

        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalheSegmentoQ = new StringBuilder();
            // Shares the counter with P and R, so Q always follows its P with the next number.
            sequencial++;
            detalheSegmentoQ.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            detalheSegmentoQ.Append("0001"); //Número do Lote
            detalheSegmentoQ.Append("3"); //Tipo de Registro
            detalheSegmentoQ.AppendFormat("{0:00000}", sequencial);  //Número de Registro no Lote
            detalheSegmentoQ.Append("Q"); //Registro - Segmento Q
            detalheSegmentoQ.Append(" "); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoQ.Append("01"); //Remessa ou Instrução - 01-Remessa  
            // Same 11-digit rule as for the issuer: up to 11 digits is CPF (1), otherwise CNPJ
            // (2).
            detalheSegmentoQ.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2"); //Tipo de Inscrição do Pagador
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); //CPF/CNPJ do Pagador
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome do Pagador
            // Street, number and complement are joined with spaces and trimmed so missing parts
            // leave no leading or trailing blanks before truncation to 40 columns.
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //Endereço do Pagador
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //Bairro do Pagador
            // SomenteNumeros is called on Cli_CEP directly, so a null postcode depends on how that
            // helper treats null.
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, " ", AlinhametoValor.Esquerda)); //CEP do Cliente
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //Cidade do Cliente
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); //Estado do Cliente
            // Guarantor data is written only when a guarantor name exists; otherwise the block is
            // filled with zeros and blanks of the same width.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                detalheSegmentoQ.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2"); //CPF/CNPJ do Avalista/Sacador
                detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); //CPF/CNPJ do Avalista/Sacador
                detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda)); //Nome do Avalista/Sacador
            }
            else
            {
                detalheSegmentoQ.Append("0"); //Tipo de Inscrição do Avalista/Sacador
                detalheSegmentoQ.Append("000000000000000"); //Continuação CPF/CNPJ do Avalista/Sacador
                detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda)); //Continuação do Avalista/Sacador
            }
            detalheSegmentoQ.Append("000");
            detalheSegmentoQ.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));
            return detalheSegmentoQ.ToString();
        }

        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalheSegmentoR = new StringBuilder();
            sequencial++;
            detalheSegmentoR.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            detalheSegmentoR.Append("0001"); //Número do Lote
            detalheSegmentoR.Append("3"); //Tipo de Registro
            detalheSegmentoR.AppendFormat("{0:00000}", sequencial); //Núm. Sequencial do Registro no Lote
            detalheSegmentoR.Append("R"); //Código Segmento do Registro
            detalheSegmentoR.Append(" "); //Área exclusiva FEBRABAN/CNAB
            detalheSegmentoR.Append("01"); // Remessa ou Instrução - 01-Remessa
            // 2 + 32 + 14 zeros fill the unused third discount block.
            detalheSegmentoR.Append(FuncoesHelper.FormataCampo("0", 2 + 32 + 14, "0", AlinhametoValor.Esquerda)); // Desconto 3 - 2+32+14 (Não usado, Preenchimento com 0)
            detalheSegmentoR.Append("2"); // Código da Multa - 2-Multa Percentual
            // The fine starts the day after the due date; Multa is a percentage in cents of a
            // percent, so 2% is written as 000000000000200.
            detalheSegmentoR.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); // Data da Multa
            detalheSegmentoR.AppendFormat("{0:000000000000000}", boleto.Multa * 100); // Valor/Percentual a ser aplicado
            detalheSegmentoR.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda)); // Campos Mesanagem (Uso Broker)
            detalheSegmentoR.Append(FuncoesHelper.FormataCampo("0", 10 + 6, "0", AlinhametoValor.Esquerda)); // Campos Mesanagem (Uso Broker)
            detalheSegmentoR.Append(" "); // Área exclusiva FEBRABAN/CNAB
            detalheSegmentoR.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda)); // Débito Automático - Controle do Participante (Uso Broker)
            detalheSegmentoR.Append("  "); // Área exclusiva FEBRABAN/CNAB
            detalheSegmentoR.Append("0"); // Aviso de Débito Automático - 0-Não emitir
            detalheSegmentoR.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); // Área exclusiva FEBRABAN/CNAB
            return detalheSegmentoR.ToString();
        }

        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder trailerLote = new StringBuilder();
            trailerLote.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            trailerLote.Append("0001"); //Numero do Lote
            trailerLote.Append("5"); //Tipo de Registro
            trailerLote.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); //Área exclusiva FEBRABAN/CNAB
            // Adds 2 for the batch header and batch trailer: 3 slips with one fine give 7 details
            // and 9 records in the batch.
            trailerLote.AppendFormat("{0:000000}", sequencial + 2); //Quantidade de Registro no Lote
            trailerLote.Append("000000"); //Qtde. Títulos em Cobrança
            trailerLote.Append("00000000000000000"); //Valor Total dos Títulos em Carteiras
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); //Qtde. Total de Títulos Comando 06 – Liquidação
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda)); //Qtde. Total de Títulos Comando 06 – Liquidação
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); //Qtde. Total de Títulos Comando 09 – Baixa
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda)); //Qtde. Total de Títulos Comando 09 – Baixa
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); //Qtde. Total de Títulos Comando 12 – Abatimento
            trailerLote.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda)); //Qtde. Total de Títulos Comando 12 – Abatimento
            trailerLote.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda)); //Nº do Aviso de Lançamento
            trailerLote.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda)); //Área exclusiva FEBRABAN/CNAB
            return trailerLote.ToString();
        }

        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder trailer = new StringBuilder();
            trailer.AppendFormat("{0:000}", boleto.NumeroBanco); //Código do Banco
            trailer.Append("9999"); //Número do Lote
            trailer.Append("9"); //Tipo de Registro
            trailer.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); //Área exclusiva FEBRABAN/CNAB
            trailer.Append("000001"); //Qtde. de Lotes
            // Adds 4 for file header, batch header, batch trailer and file trailer: 7 details give
            // 11 records.
            trailer.AppendFormat("{0:000000}", sequencial + 4); //Quantidade de Registros no Arquivo
            trailer.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda)); //Qtde. de Contas p/ Conc.(Lotes)
            trailer.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda)); //Área exclusiva FEBRABAN/CNAB
            return trailer.ToString();
        }
    }
}
