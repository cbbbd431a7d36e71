/*
 * Builds a fixed-width 240-column CNAB remittance text from an MV_RemessaBoleto. Gerar picks the
 * file name from TipoArquivo, gets the content from GerarRemessa, and writes it to disk only when
 * GravarArquivo is set. GerarRemessa emits, one line each and in this order, the file header, the
 * batch header, the detail segments, the batch trailer and the file trailer. Header and trailer
 * fields come from the first slip, while the detail segments walk every slip. One int counter is
 * passed by ref through the segment builders, and both trailers derive their record counts from
 * its final value. The P segment builder also writes defaults for Aceite and CodigoProtesto back
 * onto the slip objects.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Entidades;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca.Remessa.Itau.Layouts
{
    internal class CNAB240
    {
        /// <summary>
        /// Set once by the constructor and read by every builder; the slips it holds are modified
        /// in place by GerarDetalheSegmentoP.
        /// </summary>
        MV_RemessaBoleto _remessaBoleto;
        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }


        /// <summary>
        /// When TipoArquivo matches neither case, Nome and Extensao keep their defaults, but
        /// content is still built. Any exception is rethrown as a new Exception with the same
        /// message and the original as its inner exception.
        /// </summary>
        internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
        {
            Jalritor.Boleto.Entidades.MV_Arquivo arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();
            try
            {
                // The first slip supplies bank, account and issuer data for the headers, the
                // trailers and the file name. With an empty Boletos list it is null, and the first
                // member access on it throws inside the try.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // The name is the MesArquivo text, then the day of month in two digits,
                        // then the sequence in four digits. Example: day 7 and sequence 12 give
                        // the MesArquivo text followed by "070012.CRM".
                        arquivo.Nome = string.Format("{0}{1:dd}{2:0000}.CRM", UtilBoleto.FuncoesHelper.MesArquivo(), DateTime.Now, _remessaBoleto.SequenciaArquivo);
                        arquivo.Extensao = Extencion.CRM;
                        break;
                    case TipoArquivo.Finnet:
                        // The bank number is padded to three digits and the date is written as
                        // ddMMyy. Example: bank 1 generated on 5 March 2024 gives "COB.001.", the
                        // account text, then "050324", the sequential and ".REM".
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        arquivo.Extensao = Extencion.REM;
                        break;
                }
                // The content is built before the disk write because GravarArquivoDisco receives
                // it. The value it returns is kept as Diretorio.
                arquivo.Conteudo = GerarRemessa(boleto);
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message, ex);
            }
            return arquivo;
        }

        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();
            // Starts at zero. Every detail segment increments it before writing, so after
            // GerarDetalhe it equals the number of detail records.
            int sequenciaDetalhe = 0;

            sb.AppendLine(GerarHeader(boleto));
            sb.AppendLine(GerarHeaderLote(boleto));
            // Uses Append rather than AppendLine because GerarDetalhe already ends each segment
            // with its own line break.
            sb.Append(GerarDetalhe(ref sequenciaDetalhe));
            // Needs the final detail count, so it must run after GerarDetalhe.
            sb.AppendLine(GerarTrailerLote(boleto, sequenciaDetalhe));
            sb.AppendLine(GerarTrailer(boleto, sequenciaDetalhe));

            return sb.ToString();
        }

        /// <summary>
        /// The file header is record type 0 in batch 0000. Fields are concatenated with no
        /// separators, so every field's position depends on the widths before it, and changing one
        /// width shifts all later columns.
        /// </summary>
        private string GerarHeader(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Cód. Banco
            sb.Append("0000"); //Lote de Serviço
            sb.Append("0"); //Tipo de Registro
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita)); //CNAB
            // Writes 1 when the issuer document has at most 11 characters and 2 otherwise. A null
            // Emi_CNPJ makes the lifted comparison false, so it also yields 2.
            sb.Append((boleto.Emi_CNPJ?.Length <= 11) ? "1" : "2"); //Tipo de Inscrição
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita)); //N° Inscrição da Emp
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda)); //N° Convênio Líder
            sb.Append("0"); //Zeros
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita)); //Agência
            sb.Append(" "); //CNAB
            sb.Append("0000000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Conta, 5, "0", AlinhametoValor.Direita)); //Conta
            sb.Append(" ");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda)); //DAC
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome da Empresa
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("BANCO ITAU SA", 30, " ", AlinhametoValor.Esquerda)); //Nome do Banco
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita)); //CNAB
            sb.Append("1");
            // The date and the time each read DateTime.Now separately.
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //Data de Geração
            sb.AppendFormat("{0:HHmmss}", DateTime.Now); //Hora de Geração 
            // The same SequenciaArquivo feeds the 0000-style file name and this six-digit field.
            // Example: 12 is written here as 000012.
            sb.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo); //Sequência do Arquivo
            sb.Append("040"); //Versão do Layout
            sb.Append("00000"); //Densidade
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 54, " ", AlinhametoValor.Direita)); //CNAB
            sb.Append("000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Direita)); //CNAB

            return sb.ToString();
        }

        /// <summary>
        /// The batch header is record type 1 for batch 0001, the only batch this builder writes.
        /// Every detail and batch-trailer record repeats that batch number.
        /// </summary>
        private string GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Cód. Banco
            sb.Append("0001"); //Lote de Serviço
            sb.Append("1"); //Tipo de Registro
            sb.Append("R"); //Operação
            sb.Append("01"); //Tipo de Serviço
            sb.Append("00"); //Zeros
            sb.Append("030"); //Versão do Layout
            sb.Append(" ");
            // Applies the same rule as the file header: at most 11 characters gives 1, otherwise
            // or when null gives 2.
            sb.Append((boleto.Emi_CNPJ?.Length <= 11) ? "1" : "2"); //Tipo de Inscrição
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita)); //N° Inscrição da Empresa
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Esquerda)); //N° Convênio Líder
            sb.Append("0");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita)); //Agência
            sb.Append(" ");
            sb.Append("0000000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Conta, 5, "0", AlinhametoValor.Direita)); //Conta
            sb.Append(" ");
            sb.Append(TextoHelper.Substring(boleto.DigitoConta, 0, 1)); //DAC
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome da Empresa
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita)); //CNAB
            // Same sequence as the file header, but padded to eight digits. Example: 12 becomes
            // 00000012.
            sb.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo); //N° Remessa / Retorno
            sb.AppendFormat("{0:ddMMyyyy}", DateTime.Now); //Data de Geração
            sb.Append("00000000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita)); //CNAB

            return sb.ToString();
        }

        /// <summary>
        /// For each slip it writes segments P and Q, and adds R only when Multa is positive.
        /// Example: two slips, one with a fine, produce P, Q, R, P, Q and leave the counter at 5.
        /// </summary>
        private string GerarDetalhe(ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            foreach (MV_Boleto boleto in _remessaBoleto.Boletos)
            {
                sb.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                sb.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));
                if (boleto.Multa > 0)
                    sb.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return sb.ToString();
        }

        /// <summary>
        /// Segment P carries the title data: account, our number, due date, amount, interest,
        /// discount, rebate and protest instruction.
        /// </summary>
        private string GerarDetalheSegmentoP(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            // Increments before formatting, so the first P of a file is numbered 00001. The number
            // keeps rising across the Q and R segments that follow.
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Cód. Banco
            sb.Append("0001"); //Lote de Serviço
            sb.Append("3"); //Tipo de Registro
            sb.AppendFormat("{0:00000}", sequencial); //N° Sequencial de Reg. em Lote
            sb.Append("P"); //Cód. Seg. Reg. Det.
            sb.Append(" "); //CNAB
            sb.Append("01"); //Cód. de Movimento
            sb.Append("0"); //Zeros
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Agencia, 4, "0", AlinhametoValor.Direita)); //Agência
            sb.Append(" ");
            sb.Append("0000000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Conta, 5, "0", AlinhametoValor.Direita)); //Conta
            sb.Append(" ");
            sb.Append(TextoHelper.Substring(boleto.DigitoConta, 0, 1)); //DAC
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda)); //Nosso Número
            sb.Append("00000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda)); //Seu Número
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //Data de Vencimento
            // Converts the amount to cents in 15 digits. Example: 200.00 becomes 20000, written as
            // 000000000020000.
            sb.AppendFormat("{0:000000000000000}", (boleto.Valor * 100)); //Valor
            sb.Append("00000");
            sb.Append(" ");
            sb.Append("01");
            // The default "N" is stored on the slip itself, so later reads of Aceite see it too.
            if (string.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Aceite, 1, " ", AlinhametoValor.Esquerda)); //Aceite
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento); //Data de Emissão
            sb.Append("0");
            sb.Append("00000000");
            // Turns the slip's JurosMora, a percentage, into a currency amount; the slip keeps its
            // percentage. Example: value 200.00 at 1 gives 2.00.
            var jurosMoraValor = (boleto.Valor * boleto.JurosMora / 100).Round(2);
            // Writes the interest amount computed above, in cents. Example: 2.00 becomes
            // 000000000000200.
            sb.AppendFormat("{0:000000000000000}", jurosMoraValor * 100); //Juros de Mora
            sb.Append("0");
            // A positive CodigoDesconto writes the due date as the discount date, followed by a
            // value whose meaning depends on the code.
            if (boleto.CodigoDesconto > 0)
            {
                sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //Data de Vencimento
                switch (boleto.CodigoDesconto)
                {
                    case 1:
                        // Code 1 takes a fixed amount in cents. Example: 5.00 becomes 500.
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    case 2:
                        // Code 2 writes the percentage times 100. Example: 2.5 becomes 250.
                        sb.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    case 3:
                    case 4:
                        // Codes 3 and 4 take DescontoAntecipacao as a percentage of Valor, spread
                        // over 30 days and rounded to cents. Example: Valor 300 at 3 gives 9.00,
                        // then 0.30, then 30.
                        sb.AppendFormat("{0:000000000000000}", ((boleto.Valor * boleto.DescontoAntecipacao / 100) / 30).Round(2) * 100);
                        break;
                    case 5:
                        // Code 5 takes DescontoAntecipacao as an amount and divides it by 30.
                        // Example: 9.00 gives 0.30, written as 30.
                        sb.AppendFormat("{0:000000000000000}", ((boleto.DescontoAntecipacao) / 30).Round(2) * 100);
                        break;
                }
            }
            else // SEM DESCONTO;
            {
                sb.Append("00000000"); //Data de Desconto (2)
                sb.Append("000000000000000");
            }
            sb.Append("000000000000000"); //Valor do IOF
            sb.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100); //Valor do Abatimento
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda)); //Uso da Empresa
            // A zero code becomes 3 and is stored on the slip. That stored value is written only
            // when Protesto is set; otherwise the fixed "3" and "00" below are used.
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;
            if (boleto.Protesto)
            {
                sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita)); // Cód. Protesto
                // Days to protest in two digits. Example: 5 becomes 05.
                sb.AppendFormat("{0:00}", boleto.NumeroDiasProtesto); //Dias para Protesto
            }
            else
            {
                sb.Append("3");
                sb.Append("00");
            }
            sb.Append("0"); //CNAB
            sb.Append("00"); //Cód. Moeda
            sb.Append("0000000000000"); // Numero do Contrato do Credito
            sb.Append(" ");

            return sb.ToString();
        }

        /// <summary>
        /// Segment Q carries the payer's document, name and address, plus the guarantor data when a
        /// guarantor name is present.
        /// </summary>
        private string GerarDetalheSegmentoQ(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Cód. Banco
            sb.Append("0001"); //Lote de Serviço
            sb.Append("3"); //Tipo de Registro
            sb.AppendFormat("{0:00000}", sequencial); //N° Sequencial de Reg. em Lote
            sb.Append("Q"); //Cód. Seg. Reg. Det.
            sb.Append(" "); //CNAB
            sb.Append("01"); //Cód. De Movimento
            // Applies the same length rule to the payer's document: at most 11 characters gives 1,
            // otherwise or when null gives 2.
            sb.Append((boleto.Cli_CPFCNPJ?.Length <= 11) ? "1" : "2"); //Tipo de Inscrição
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); //N° Inscrição
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome
            // Street, number and complement are joined with single spaces and trimmed at both
            // ends. Example: "RUA A", "10" and an empty complement give "RUA A 10". An empty
            // number in the middle still leaves two spaces.
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper()); //Endereço
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //Bairro
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda)); //Cep
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper()); //Cidade
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda)); //UF
            // Both branches fill the same 56 columns, 1+15+30+10 with a guarantor and 1+15+40
            // without, so the later fields stay in place.
            if (!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                sb.Append((boleto.Aval_CPFCNPJ?.Length <= 11) ? "1" : "2"); // Tipo de Inscrição
                sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita)); //N° Inscrição
                sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper()); //Nome
                sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda)); // Branco (10)
            }
            else
            {
                sb.Append("0");
                sb.Append("000000000000000");
                sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita)); // Branco
            }
            sb.Append("000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita)); // Branco

            return sb.ToString();
        }

        /// <summary>
        /// Segment R is written only when Multa is positive. It states fine code 2, starting on the
        /// due date.
        /// </summary>
        private string GerarDetalheSegmentoR(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            sequencial++;

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Cód. Banco
            sb.Append("0001"); //Lote de Serviço
            sb.Append("3"); //Tipo de Registro
            sb.AppendFormat("{0:00000}", sequencial); //N° Sequencial de Reg. em Lote
            sb.Append("R");
            sb.Append(" ");
            sb.Append("01"); //Cód. De Movimento
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda)); //Desconto 2, 3 e Mensagem
            sb.Append("2"); //Cód. Da Multa
            sb.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento); //Data de Vencimento
            // Multa is written times 100 in 15 digits. Example: 2.00 becomes 000000000000200.
            sb.AppendFormat("{0:000000000000000}", boleto.Multa * 100); //Valor da Multa
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 110, " ", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda)); //Cód. Info
            sb.Append(" "); //Informação
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda)); //Cód. Info
            sb.Append("  "); //Informação
            sb.Append("0"); //Aviso Deb. Auto
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); //Branco

            return sb.ToString();
        }

        /// <summary>
        /// The batch trailer is record type 5. Its record count covers the details plus the batch
        /// header and this trailer.
        /// </summary>
        private string GerarTrailerLote(MV_Boleto boleto, int sequencial)
        {
            StringBuilder sb = new StringBuilder();
            decimal totalGeral = _remessaBoleto.Boletos.Sum(x => x.Valor).Round(2);

            sb.AppendFormat("{0:000}", boleto.NumeroBanco); //Cód. Banco
            sb.Append("0001"); //Lote de Serviço
            sb.Append("5");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda)); //CNAB
            // Adds 2 to the detail count. Example: 5 detail records give 000007.
            sb.AppendFormat("{0:000000}", sequencial + 2);
            sb.Append("000000");
            sb.Append("00000000000000000");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda)); //CNAB
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda)); //CNAB

            return sb.ToString();
        }

        /// <summary>
        /// The file trailer is record type 9 in batch 9999. It always reports one batch.
        /// </summary>
        private string GerarTrailer(MV_Boleto boleto, int sequencial)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendFormat("{0:000}", boleto.NumeroBanco);
            sb.Append("9999");
            sb.Append("9");
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            sb.Append("000001");
            // Adds 4 to the detail count for the file header, batch header, batch trailer and this
            // trailer. Example: 5 detail records give 000009.
            sb.AppendFormat("{0:000000}", sequencial + 4);
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            sb.Append(UtilBoleto.FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            return sb.ToString();
        }
    }
}
