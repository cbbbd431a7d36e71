using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.BIB.Layouts
{
    /// <summary>
    /// Writes one remittance file with a single batch (lot 0001) in the 240-position layout; every
    /// record is built field by field, so each field's width must stay exact.
    /// </summary>
    internal class CNAB240
    {
        private MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Builds the file name, the content and, when GravarArquivo is set, the path on disk; any
        /// failure is rethrown as a new Exception that keeps the original as inner exception.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivoRetorno = new MV_Arquivo();
            try
            {
                // All file-level and batch-level fields come from the first slip, so every slip in
                // the remittance is expected to share bank, agreement and issuer; with an empty
                // list this is null and the header build throws.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // For example, a run on 5 March gives "CB050301.REM"; two Sistema files
                        // built on the same day get the same name.
                        arquivoRetorno.Nome = String.Format("CB{0:ddMM}01.REM", DateTime.Now);
                        arquivoRetorno.Extensao = Extencion.REM;
                        break;

                    case TipoArquivo.Finnet:
                        // Bank number is padded to three digits and the date is written as ddMMyy;
                        // any TipoArquivo other than these two leaves the name unset.
                        arquivoRetorno.Nome = String.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivoRetorno.Extensao = Extencion.REM;
                        break;
                }

                arquivoRetorno.Conteudo = GerarRemessa(boleto);

                if (_remessaBoleto.GravarArquivo)
                    arquivoRetorno.Diretorio = FuncoesHelper.GravarArquivoDisco(arquivoRetorno.Conteudo, arquivoRetorno.Nome, arquivoRetorno.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }

            return arquivoRetorno;
        }

        /// <summary>
        /// Record order is fixed: file header, batch header, detail segments, batch trailer, file
        /// trailer. The trailers need the final detail count, so they must come after GerarDetalhe.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            int sequencial = 0;
            sb.AppendLine(GerarHeader(boleto));
            sb.AppendLine(GerarHeaderLote(boleto));

            // Detail lines already end with a line break, so Append is used here rather than
            // AppendLine.
            sb.Append(GerarDetalhe(ref sequencial));

            sb.AppendLine(GerarTrailerLote(boleto, sequencial));
            sb.AppendLine(GerarTrailer(boleto, sequencial));

            return sb.ToString();
        }

        #region Registros

        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder detail = new StringBuilder();

            detail.AppendFormat("{0:000}", boleto.NumeroBanco); // [1.1] Código do Banco da Conta do Cedente
            detail.Append("0000"); // [1.2] Lote de Serviço do Boleto
            detail.Append("0"); // [1.3] Tipo de Registro do Boleto
            detail.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); // [1.4]
            // An issuer number of 11 characters or fewer is written as type 1, anything longer (or
            // null) as type 2.
            detail.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2"); //Tipo de inscrição da empresa                
            detail.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); // [1.5] Inscrição do CNPJ
            detail.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda)); // [1.6] Código do Convênio de serviço
            detail.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda)); // [1.7] Código do Convênio de serviço

            detail.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda)); // [1.8] Nome da Empresa    
            detail.Append(FuncoesHelper.FormataCampo("BANCO INDUSTRIAL DO BRASIL", 30, " ", AlinhametoValor.Esquerda)); // [1.9] Nome do Banco
            detail.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); // [1.10] Uso Exclusivo FEBRABAN/CNAB
            detail.Append("1"); // [1.11] Identificação ARQUIVO                    
            detail.AppendFormat("{0:ddMMyyyy}", DateTime.Now); // [1.12] Data da geração do arquivo
            detail.AppendFormat("{0:HHmmss}", DateTime.Now); // [1.13] Hora da Geração do arquivo (hhmmss)            
            detail.Append("000000"); // [1.14] Número Sequencial do arquivo
            detail.Append("101"); // [1.15] Número da Versão do arquivo            
            detail.Append("01600"); // [1.16] Densidade de Gravação do Arquivo - (BPI(Bytes por polegada))
            detail.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita)); //[1.17] Uso Exclusivo FEBRABAN/CNAB
            return detail.ToString();
        }

        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder detail = new StringBuilder();
            detail.AppendFormat("{0:000}", boleto.NumeroBanco); //[2.1] Código do Banco
            detail.Append("0001"); //[2.2] Lote de Serviço 
            detail.Append("1"); //[2.3] Tipo de registro
            detail.Append("R"); //[2.4] Tipo de Operação. R = REMESSA
            detail.Append("01"); //[2.5] Tipo de Serviço
            detail.Append("  "); //[2.6] Uso Exclusivo FEBRABAN/CNAB
            detail.Append("030"); //[2.7] Nr versão do Layout
            detail.Append(" "); //[2.8] Uso Exclusivo FEBRABAN/CNAB
            detail.Append(boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2");//[2.9] Tipo inscrição da Empresa
            detail.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));//[2.10] N de Inscrição da EMPRESA
            detail.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda));//[2.11] Código do convênio de serviço
            detail.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda));//[2.12] Código do convênio de serviço

            detail.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));  //[2.13] Nome da Empresa
            detail.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita)); //[2.14] Mensagem/Instrução Cedente
            detail.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo); //[2.15] Nº Remessa/Retorno
            detail.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //[2.16] Data Geração Arquivo
            detail.Append("00000000"); //[2.17] Data do crédito Zeros
            detail.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita)); //[2.18] Uso Exclusivo FEBRABAN/CNAB
            return detail.ToString();
        }

        /// <summary>
        /// Each slip always gets P and Q; R only when there is a fine, and Y52 only for a model 55
        /// invoice with an access key. Every segment raises the shared sequencial, which numbers
        /// the records in the batch and feeds both trailer counts.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                detalhe.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                if (boleto.Multa > 0)
                    detalhe.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));

                if (!string.IsNullOrWhiteSpace(boleto.NFeID) && boleto.Modelo == "55")
                    detalhe.AppendLine(GerarDetalheSegmentoY52(boleto, ref sequencial));
            }

            return detalhe.ToString();
        }

        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            // Incremented before it is written, so the first segment in the batch is numbered
            // 00001.
            sequencial += 1;
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco); //[p.1] Código do banco
            detalhe.Append("0001"); //[p.2]
            detalhe.Append("3"); //[p.3] Registro do detalhe
            detalhe.AppendFormat("{0:00000}", sequencial); //[p.4] Nº sequencial no lote
            detalhe.Append("P"); //[p.5] Código segmento p
            detalhe.Append(" "); //[p.6] Uso exclusivo
            detalhe.Append("01"); //[p.7] Código movimento
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Convenio, 20, " ", AlinhametoValor.Esquerda)); // [p.8] código do convênio de serviços
            detalhe.Append(FuncoesHelper.FormataCampo("5", 1, "0", AlinhametoValor.Direita)); // [p.9] Identificação do título no banco            
            detalhe.Append("000"); // [p.10] Código da carteira
            detalhe.Append("00"); //p.11 Uso exclusivo
            detalhe.Append(FuncoesHelper.FormataCampo("121", 3, "0", AlinhametoValor.Direita)); // [p.12] Número da carteira
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 11, "0", AlinhametoValor.Direita)); // [p.13] Nosso número
            detalhe.Append("3"); // [p.14] Código da moeda
            detalhe.Append(boleto.Registro ? "1" : "2"); //[p.15] Forma de cadastro do título no banco
            detalhe.Append("2"); //[p.16] Tipo de documento
            // Writes two one-character fields; an Emitente value other than these two writes
            // neither, which shifts every later field in the record.
            switch (boleto.Emitente)
            {
                case UtilBoleto.Emitente.Cedente:
                    detalhe.Append("2");
                    detalhe.Append("2");
                    break;
                case UtilBoleto.Emitente.Banco:
                    detalhe.Append("1");
                    detalhe.Append("1");
                    break;
            }

            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda)); // [p.18] Número do documento de cobrança
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //[p.19] Data de vencimento

            // Amounts are written in cents with no decimal point, e.g. 1234.56 becomes
            // 000000000123456; a value with more than two decimals would carry a fraction into the
            // field.
            detalhe.AppendFormat("{0:000000000000000}", boleto.Valor * 100); // [p.20] Valor nominal do título            
            detalhe.Append("00000"); // [p.21] Zeros
            detalhe.Append(" "); // [p.22] Uso exclusivo

            detalhe.Append("02"); // [p.23] Espécie do título. 02 Duplicata
            // This changes the slip itself, so the default "N" remains on the object after the
            // file is built.
            if (String.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            detalhe.Append(boleto.Aceite); // [p.24] Identificação de título Aceito / Não aceito            
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento); // [p.25] Data da emissão do título

            // A zero code is set to 3 on the slip, but only takes effect in the branch below when
            // JurosMora is positive.
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3; //Isento

            if (boleto.JurosMora > 0)
            {
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita)); // Código dos juros de mora
                detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); // [p.26] Juros de mora a ser aplicado a partir de D+1                
                // With code 1 JurosMora is a percentage of the face value, turned into an amount
                // here, e.g. 1000.00 at 2 becomes 20.00, written as 2000. The slip's JurosMora is
                // left as it was.
                if (boleto.CodigoJurosMora == 1)
                {
                    var jurosMoraValor = boleto.Valor * boleto.JurosMora / 100;
                    jurosMoraValor = ConversorHelper.Round(jurosMoraValor, 2);
                    detalhe.AppendFormat("{0:000000000000000}", jurosMoraValor * 100); // [p.27] Juros de mora
                }
                else
                {
                    detalhe.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100); // [p.27] Juros de mora
                }
            }
            else
            {
                // With no interest the code 3, a zeroed date and a zeroed amount are written
                // whatever CodigoJurosMora holds.
                detalhe.Append("3"); // [p.26] Isento de Juros                
                detalhe.Append("00000000"); // [p.27] Juros de mora             
                detalhe.Append("000000000000000"); // [p.27] Juros de mora            
            }

            // Only the code's last digit fits the one-position field; codes above 5 write a date
            // and a zeroed amount.
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita)); // [p.25] Código do desconto 1      

            if (boleto.CodigoDesconto > 0)
            {
                detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); // [p.26] Data do desconto 1        

                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        detalhe.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100); // [p.27] Valor/Percentual a ser concedido        
                        break;
                    case 2:
                        detalhe.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100); // [p.27] Valor/Percentual a ser concedido        
                        break;
                    case 3:
                    case 4:
                        // The daily discount is a share of the face value spread over 30 days,
                        // e.g. 900.00 at 3 gives 0.90, written as 90.
                        detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.Valor * boleto.DescontoAntecipacao / 100 / 30, 2) * 100); // [p.27] Valor/Percentual a ser concedido        
                        break;
                    case 5:
                        // Here DescontoAntecipacao is taken as a monthly amount and divided by 30
                        // for a daily figure.
                        detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100); // [p.27] Valor/Percentual a ser concedido        
                        break;
                    default:
                        detalhe.Append("000000000000000"); // [p.27] Valor/Percentual a ser concedido
                        break;
                }
            }
            else
            {
                detalhe.Append("00000000"); // [p.26] Data do desconto 1
                detalhe.Append("000000000000000"); // [p.27] Valor/Percentual a ser concedido      
            }

            detalhe.Append("000000000000000"); // [p.28] Valor do IOF            

            detalhe.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100); // [p.29] Valor do abatimento
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda)); // [p.30] Identificação do título na empresa            
            // These two unnumbered fields hold the protest code and days; days above 99 do not fit
            // the two positions.
            if (boleto.Protesto)
            {
                detalhe.Append("1"); //Protestar             
                detalhe.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); // Dias para Protesto                
            }
            else
            {
                detalhe.Append("3"); //Não protestar             
                detalhe.Append("00"); // Sem dias de Protesto     
            }

            detalhe.Append("2"); // [p.31] Código para devolução - 0,1,2            
            detalhe.Append("000"); // [p.32] Prazo para a Devolução            
            detalhe.Append("09"); // [p.33] Código da Moeda
            detalhe.Append("0000000000"); // [p.34] Uso Exclusivo FEBRABAN/CNAB
            detalhe.Append(" "); // [p.35] Uso Exclusivo FEBRABAN/CNAB
            return detalhe.ToString();
        }

        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial += 1;
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco); //[Q.1] Nº do banco
            detalhe.Append("0001"); //[Q.2] Lote de serviço p
            detalhe.Append("3"); //[Q.3] Registro do Detalhe
            detalhe.AppendFormat("{0:00000}", sequencial); //[Q.4] Nº sequencial no lote
            detalhe.Append("Q"); // [Q.5] Código Segmento Q
            detalhe.Append(" "); //[Q.6] Uso exclusivo
            detalhe.Append("01"); //[Q.7] Código de movimento
            detalhe.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2");//[Q.8] Tipo de inscrição do sacado;
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); //[Q.8+1 a 5] Inscrição do Sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); //[Q.5] Nome do Sacado
            // Street, number and complement are joined and trimmed, so empty parts leave no spaces
            // at the ends before the value is cut to 40 positions.
            detalhe.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); // [Q.6] Endereco do sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //[Q.7] Bairro do sacado
            // Only the digits of the postal code are kept before it is padded to 8 positions.
            detalhe.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(boleto.Cli_CEP), 8, "0", AlinhametoValor.Esquerda)); //[Q.8] CEP do sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //[Q.9] Cidade do sacado
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); // [Q.10] Estado
            // The guarantor fields are filled only when a guarantor name is present; otherwise the
            // type and number are zero-filled and the name left blank.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                detalhe.Append(boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2");// Tipo de inscrição do Reembolsar-SE (Aval)
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); // [Q.11] Inscrição do Reembolsar-SE (Aval)
                detalhe.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda)); // [Q.11] Nome do Reembolsar-SE (Aval)
            }
            else
            {
                // Fills the one-position type and the 15-position number together, keeping the
                // same width as the guarantor branch above.
                detalhe.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda)); // Tipo e inscrição do Reembolsar-SE (Aval)
                detalhe.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Esquerda)); // [Q.11] Nome do Reembolsar-SE (Aval)
            }
            detalhe.Append("000"); // [Q.12] Numero Bancario
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita)); // [Q.13] Uso Exclusivo FEBRABAN/CNAB
            return detalhe.ToString();
        }

        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial += 1;
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco); // [R.1] Nº do banco;
            detalhe.Append("0001"); // [R.2] Lote de serviço
            detalhe.Append("3"); // [R.3] Registro do detalhe
            detalhe.AppendFormat("{0:00000}", sequencial); // [R.4] Nº sequencial no lote
            detalhe.Append("R"); // [R.5] Código do segmento do registro
            detalhe.Append(" "); // [R.6] Uso exclusivo
            detalhe.Append("01"); // [R.7] Código movimento
            // Fills the second and third discount blocks with zeros in one 48-position field.
            detalhe.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda)); // [R.7+1]->[R.8] Desconto 2 e 3 zerados
            detalhe.Append("2"); // [R.8] Código da multa 1 = Multa em Valor, 2 = Multa em percentual
            detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1)); // [R.9] Data da multa 
            // Code 2 marks the fine as a percentage, written with four decimal places, e.g. 2
            // becomes 000000000020000; the fine applies from the day after the due date.
            detalhe.AppendFormat("{0:000000000000000}", boleto.Multa * 10000); // [R.10] Valor ou percentual da multa
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda)); // [R.10+1 a 14] Mensagem para o sacado
            detalhe.Append(FuncoesHelper.FormataCampo("0", 8, "0", AlinhametoValor.Esquerda)); // [R.15] Código do Debito
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 23, " ", AlinhametoValor.Esquerda)); // [R.16] Uso Exclusivo FEBRABAN/CNAB
            detalhe.Append("0"); // [R.17] Aviso de Debitos
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); // [R.18] Uso exclusivo FEBRABAN/CNAB
            return detalhe.ToString();
        }


        /// <summary>
        /// Gerado informações referentes a Nota Fiscal
        /// </summary>
        private string GerarDetalheSegmentoY52(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();
            sequencial += 1;
            detalhe.AppendFormat("{0:000}", boleto.NumeroBanco);
            detalhe.Append("0001");
            detalhe.Append("3");
            detalhe.AppendFormat("{0:00000}", sequencial);
            detalhe.Append("Y");
            detalhe.Append(" ");
            detalhe.Append("01");
            detalhe.Append("52");
            // Invoice number, accounting value in cents, issue date (zeros when unset) and the
            // 44-position access key follow the "52" record identifier.
            detalhe.AppendFormat("{0:000000000000000}", boleto.NumeroNota);
            detalhe.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.ValorContabilNota, 2) * 100);
            if (boleto.DataEmissaoNota > DateTime.MinValue)
                detalhe.AppendFormat("{0:ddMMyyyy}", boleto.DataEmissaoNota);
            else
                detalhe.Append("00000000");

            // A key shorter than 44 characters is padded with zeros, not spaces.
            detalhe.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, "0", AlinhametoValor.Esquerda));
            detalhe.Append(FuncoesHelper.FormataCampo(" ", 139, " ", AlinhametoValor.Esquerda));
            return detalhe.ToString();
        }

        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder detail = new StringBuilder();
            detail.AppendFormat("{0:000}", boleto.NumeroBanco); //[5.1] Código do Banco da Conta do Cedente
            detail.Append("0001");//[5.2] Lote de Serviço do Boleto
            detail.Append("5");//[5.3] Tipo de Registro do Boleto
            detail.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));//[5.4] Uso Exclusivo FEBRABAN/CNAB
            // Counts the detail segments plus this batch's own header and trailer, e.g. 4 segments
            // give 000006.
            detail.AppendFormat("{0:000000}", sequencial + 2);//[5.5] Qtidade de registro no lote. (std. header+trailer)
            // Slip count and total value are always written as zeros here, whatever slips are in
            // the batch.
            detail.Append("000000"); //[5.6] Quantidade de títulos em cobrança.
            detail.Append("00000000000000000"); //[5.7][5.8] Valor Total dos Títulos em Carteiras.

            detail.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));                    //[5.9]Quantidade de Títulos em Carteira com Vencimento Livre no lote.
            detail.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));                  //[5.10]Valor Total de Títulos em Carteira com Vencimento Livre no lote.

            detail.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));                    //[5.11] Quantidade de Títulos em Carteira com Vencimento Vinculada no lote.
            detail.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));                  //[5.12] Valor Total de Títulos em Carteira com Vencimento Vinculada no lote.

            detail.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));                    //[5.13] Quantidade de Títulos em Carteira com Vencimento Caucionada no lote.
            detail.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));                  //[5.14] Valor Total de Títulos em Carteira com Vencimento Caucionada no lote.
            detail.Append(FuncoesHelper.FormataCampo(" ", 125, " ", AlinhametoValor.Esquerda));                 //[5.15] Uso Exclusivo FEBRABAN/CNAB

            return detail.ToString();
        }

        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder detail = new StringBuilder();
            detail.AppendFormat("{0:000}", boleto.NumeroBanco);//--[7.1] Codigo do Banco do Arquivo
            detail.Append("9999");//[7.2] Código do Lote
            detail.Append("9");//[7.3] Tipo de Registro
            detail.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));//[6.4] Uso Exclusivo CNAB/FEBRABAN
            detail.Append("000001");//[6.5] Quantidade de lotes do Arquivo
            // Adds the file header, batch header, batch trailer and file trailer to the detail
            // count, e.g. 4 segments give 000008; the single batch matches the fixed "000001"
            // above.
            detail.AppendFormat("{0:000000}", sequencial + 4);//[6.6] Quantidade de Registros no Arquivos (Registro Header + Registro Header Lote + Registro Trailer Lote + Registros do Lote + Registro Trailer)

            detail.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));                    //[6.7] Quantidade de Contas p/ Conc. ou Cádastro.
            detail.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda)); //[6.8] Uso Exclusivo CNAB/FEBRABAN
            return detail.ToString();
        }
        #endregion
    }
}
