/*
 * Builds a fixed-width CNAB 240 remittance file for a batch of boletos and returns it as an
 * MV_Arquivo. Gerar chooses the file name from TipoArquivo. GerarRemessa then writes a file
 * header, one batch header, the detail segments for each boleto, a batch trailer and a file
 * trailer, one line each. Bank, account and issuer fields come from the first boleto, while the
 * details cover every boleto. A counter passed by ref numbers the detail records and feeds the
 * record counts in both trailers, so the trailers must be built after the details. Segment P
 * writes defaults for Aceite, CodigoJurosMora and CodigoProtesto back onto the boletos it formats.
 */
using System;
using System.Text;
using System.Linq;

using Evvavex.Util;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Cobranca.Entidades;

namespace Jalritor.Boleto.Cobranca.Remessa.Banrisul.Layouts
{
    /// <summary>
    /// Generator for one remittance; the instance reads its remittance and its boletos each time
    /// Gerar runs.
    /// </summary>
    internal class CNAB240
    {
        /// <summary>
        /// Source of the boletos, TipoArquivo, SequenciaArquivo, GravarArquivo and the Finnet
        /// sequence read by every builder below.
        /// </summary>
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB240(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Returns the file with name, extension and content set; Diretorio is filled only when the
        /// file is also written to disk.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo retorno = new MV_Arquivo();
            try
            {
                // The first boleto in the list is used for the file name and for all header and
                // trailer fields, not only for its own detail lines.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:
                        // Sistema name: the first 5 characters of CodigoCedente, then Carteira,
                        // then the result of MesArquivo, then today's two-digit day, with a ".CRM"
                        // suffix.
                        retorno.Nome = string.Format("{0}{1}{2}{3:dd}.CRM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), boleto.Carteira, FuncoesHelper.MesArquivo(), DateTime.Now);
                        retorno.Extensao = Extencion.CRM;
                        break;

                    case TipoArquivo.Finnet:
                        // Finnet name: "COB.", the bank number padded to three digits (41 becomes
                        // "041"), the account, today's date as ddMMyy and the Finnet sequence,
                        // with a ".REM" suffix.
                        retorno.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
                        retorno.Extensao = Extencion.REM;
                        break;
                }


                // Content is built after the name; it is independent of TipoArquivo, so a type
                // matching neither case still gets content but keeps the default Nome and
                // Extensao.
                retorno.Conteudo = GerarRemessa(boleto);


                // The disk write uses the name and extension chosen above, and its return value
                // becomes the directory.
                if (_remessaBoleto.GravarArquivo)
                    retorno.Diretorio = FuncoesHelper.GravarArquivoDisco(retorno.Conteudo, retorno.Nome, retorno.Extensao);
            }
            catch (Exception ex)
            {
                // Wraps any failure in a new Exception with the same message; the original
                // exception, with its stack trace, is kept as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return retorno;
        }

        /// <summary>
        /// Assembles the records in the order the trailers depend on: the header, the batch header,
        /// all details, the batch trailer, then the file trailer.
        /// </summary>
        private string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();
            // Starts at zero; each detail segment increments it before writing, so the first
            // detail record is numbered 00001.
            Int32 sequencial = 0;

            stringBuilderRetorno.AppendLine(GerarHeader(boleto));
            stringBuilderRetorno.AppendLine(GerarHeaderLote(boleto));
            // Append rather than AppendLine, because each detail line already ends with its own
            // line break from GerarDetalhe.
            stringBuilderRetorno.Append(GerarDetalhe(ref sequencial));
            // After the details, sequencial holds the number of detail records. Example: two
            // boletos, one with Multa, give P, Q, P, Q, R, so sequencial is 5.
            stringBuilderRetorno.AppendLine(GerarTrailerLote(boleto, sequencial));
            stringBuilderRetorno.AppendLine(GerarTrailer(boleto, sequencial));

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// File header record (record type "0"), built from the first boleto and the current clock.
        /// </summary>
        private String GerarHeader(MV_Boleto boleto)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            // Bank code zero-padded to three digits, as in every record of the file.
            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            stringBuilderRetorno.Append("0000");
            stringBuilderRetorno.Append("0");
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));

            // Issuer type is "1" when the CNPJ/CPF has 11 or fewer characters, else "2"; a null
            // value makes the lifted comparison false and so gives "2".
            stringBuilderRetorno.Append((boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2"));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
            // CodigoCedente fills 20 characters padded with zeros using the Esquerda alignment;
            // the batch header uses the same width and alignment.
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            stringBuilderRetorno.Append(" ");
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(" ");
            // Company name is padded to 30 characters and then upper-cased.
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());

            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("BANRISUL", 30, " ", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
            stringBuilderRetorno.Append("1");
            // Generation date and time are taken from DateTime.Now as ddMMyyyy followed by HHmmss.
            stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            stringBuilderRetorno.AppendFormat("{0:HHmmss}", DateTime.Now);
            // File sequence written with six digits here, while the batch header writes the same
            // value with eight.
            stringBuilderRetorno.AppendFormat("{0:000000}", _remessaBoleto.SequenciaArquivo);
            // VersaoLayout is copied as-is with no padding. Segments P and R also compare it with
            // "103" to choose between their field variants.
            stringBuilderRetorno.Append(boleto.VersaoLayout);

            stringBuilderRetorno.Append("01600");
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// Batch header for the single batch "0001"; detail and batch trailer records carry the
        /// same batch number.
        /// </summary>
        private String GerarHeaderLote(MV_Boleto boleto)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            stringBuilderRetorno.Append("0001");
            stringBuilderRetorno.Append("1");
            stringBuilderRetorno.Append("R");
            stringBuilderRetorno.Append("01");
            stringBuilderRetorno.Append("  ");
            stringBuilderRetorno.Append(boleto.VersaoLayoutLote);
            stringBuilderRetorno.Append(" ");

            stringBuilderRetorno.Append((boleto.Emi_CNPJ?.Length <= 11 ? "1" : "2"));
            // The issuer CNPJ/CPF is 15 wide here, against 14 in the file header.
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(" ");
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda).ToUpper());
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Direita));

            // Same SequenciaArquivo as the file header, formatted with eight digits, followed by
            // today's date and an all-zero date field.
            stringBuilderRetorno.AppendFormat("{0:00000000}", _remessaBoleto.SequenciaArquivo);
            stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
            stringBuilderRetorno.Append("00000000");
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Direita));

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// Builds the detail lines for all boletos in list order, sharing the caller's counter so
        /// numbering continues across boletos.
        /// </summary>
        private String GerarDetalhe(ref Int32 sequencial)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                // Every boleto always gets a P and a Q segment.
                stringBuilderRetorno.AppendLine(GerarDetalheSegmentoP(boleto, ref sequencial));
                stringBuilderRetorno.AppendLine(GerarDetalheSegmentoQ(boleto, ref sequencial));

                // Segment R is added only when Multa is positive, so the record count per boleto
                // is either 2 or 3.
                if (boleto.Multa > 0)
                    stringBuilderRetorno.AppendLine(GerarDetalheSegmentoR(boleto, ref sequencial));
            }

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// Detail segment P: the account, NossoNumero, amounts, dates, interest, discount and
        /// protest codes for one boleto.
        /// </summary>
        private String GerarDetalheSegmentoP(MV_Boleto boleto, ref Int32 sequencial)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            sequencial++;
            //Identificação do registro header de lote
            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //Numeração sequencial do lote no arquivo (zero)
            stringBuilderRetorno.Append("0001");
            //Identificação do registro
            stringBuilderRetorno.Append("3");
            //Número sequencial de registro no lote
            stringBuilderRetorno.AppendFormat("{0:00000}", sequencial);
            //Código do segmento do registro detalhe
            stringBuilderRetorno.Append("P");
            //Uso exclusivo FEBRABAN/CNAB
            stringBuilderRetorno.Append(" ");
            //Código de movimento
            stringBuilderRetorno.Append("01");
            //Agência
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
            //Dígito verificador da agência
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
            //Parte do Nº da conta composto da Parcela do código do cedente e de 3 dígitos de controle
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Conta, 12, "0", AlinhametoValor.Direita));
            //Dígito verificador da conta
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
            //Uso Exclusivo Banco
            stringBuilderRetorno.Append(" ");
            // NossoNumero is left-aligned and space-padded to 20 characters.
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 20, " ", AlinhametoValor.Esquerda));
            //Código da carteira
            stringBuilderRetorno.Append("1");

            //Forma de cadastramento do título no Banco
            if (boleto.Registro)
                stringBuilderRetorno.Append("1");
            else
                stringBuilderRetorno.Append("2");

            //Tipo de Documento
            stringBuilderRetorno.Append("2");
            //Identificação da emissão do bloqueto
            switch (boleto.Emitente)
            {
                // Cedente writes "22" and Banco writes "11" across two one-character fields; any
                // other Emitente value appends neither character.
                case Emitente.Cedente:
                    stringBuilderRetorno.Append("2");
                    stringBuilderRetorno.Append("2");
                    break;
                case Emitente.Banco:
                    stringBuilderRetorno.Append("1");
                    stringBuilderRetorno.Append("1");
                    break;
            }

            //Número da documento atribuído ao cliente
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 15, " ", AlinhametoValor.Esquerda));
            //Data de vencimento
            stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
            //Valor da dívida
            stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.Valor * 100);
            //Nº do Banco encarregado da cobrança
            stringBuilderRetorno.Append("00000");
            //Uso Exclusivo Banco
            stringBuilderRetorno.Append(" ");
            //Espécie do Título
            stringBuilderRetorno.Append("02");
            // A blank Aceite is replaced by "N" on the boleto itself, so the caller sees the
            // change after Gerar.
            if (String.IsNullOrWhiteSpace(boleto.Aceite))
                boleto.Aceite = "N";
            stringBuilderRetorno.Append(boleto.Aceite);
            //Data da emissão do boleto
            stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", boleto.DataDocumento);
            // Defaults a zero CodigoJurosMora to 3 on the boleto. This runs before the JurosMora
            // check, so the boleto is changed even when no interest is written.
            if (boleto.CodigoJurosMora == 0)
                boleto.CodigoJurosMora = 3;

            // With interest, the code is written and the interest date is set to the day after
            // DataVencimento; otherwise the code, date and amount fields are all zeros.
            if (boleto.JurosMora > 0)
            {
                //Código do juros de mora
                //1- R$ por dia
                //2- Taxa Mensal
                //3- Isento
                stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoJurosMora.ToString(), 1, "0", AlinhametoValor.Direita));
                //Data do Juros de Mora
                stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento.AddDays(1));

                // Code 1 turns the JurosMora percentage into a money amount, rounded to cents.
                // Example: Valor 150.00 with JurosMora 2 gives 3.00, written as 000000000000300.
                if (boleto.CodigoJurosMora == 1)
                {
                    // The amount is computed into a local, so JurosMora on the slip keeps the
                    // percentage.
                    var valorJurosMora = ConversorHelper.Round((boleto.Valor * boleto.JurosMora) / 100, 2);
                    // Multiplying by 100 and formatting with an integer-only pattern writes the
                    // value in cents with no decimal point.
                    stringBuilderRetorno.AppendFormat("{0:000000000000000}", valorJurosMora * 100);
                }
                else
                {
                    //Juros de Mora / Taxa Mensal
                    stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.JurosMora * 100);
                }
            }
            else
            {
                // The code, an 8-digit date and a 15-digit amount are all zero-filled, so the
                // record keeps the same width as the interest branch.
                stringBuilderRetorno.Append("0");
                stringBuilderRetorno.Append("00000000");
                stringBuilderRetorno.Append("000000000000000");
            }

            //Desconto
            //0- Sem Desconto
            //1- Valor fixo até a data informada
            //2- Percentual até a data informada
            //3- Valor por antecipação dia corrido
            //4- Valor por antecipação dia útel
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoDesconto.ToString(), 1, "0", AlinhametoValor.Direita));
            // The discount code is written first in every case; a code above zero adds
            // DataVencimento as the discount deadline, followed by an amount.
            if (boleto.CodigoDesconto > 0)
            {
                //Data limite para o desconto
                stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);

                switch (boleto.CodigoDesconto)
                {
                    // Code 1 writes DescontoPontualidadeValor in cents, for example 5.00 becomes
                    // 000000000000500.
                    case 1:
                        //Valor Fixo
                        stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadeValor * 100);
                        break;
                    // Code 2 writes DescontoPontualidadePercentual times 100, so 1.5 becomes
                    // 000000000000150.
                    case 2:
                        //Percentual
                        stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.DescontoPontualidadePercentual * 100);
                        break;
                    // Codes 3 and 4 spread a monthly percentage over 30 days. Example: Valor 300
                    // with DescontoAntecipacao 3 gives 9 / 30 = 0.30, written as 30.
                    case 3:
                    case 4:
                        //Antecipação
                        stringBuilderRetorno.AppendFormat("{0:000000000000000}", ConversorHelper.Round((((boleto.Valor * boleto.DescontoAntecipacao) / 100) / 30), 2) * 100);
                        break;
                    // Code 5 treats DescontoAntecipacao as an amount and divides it by 30.
                    // Example: 15 gives 0.50, written as 50.
                    case 5:
                        //Antecipação
                        stringBuilderRetorno.AppendFormat("{0:000000000000000}", ConversorHelper.Round(boleto.DescontoAntecipacao / 30, 2) * 100);
                        // Codes above 5 match no case, so they write the date but append no
                        // amount.
                        break;
                }
            }
            else
            {
                // With no discount, the date and amount are zero-filled.
                stringBuilderRetorno.Append("00000000");
                stringBuilderRetorno.Append("000000000000000");
            }

            //IOF
            stringBuilderRetorno.Append("000000000000000");
            //Valor do Abatimento
            stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.ValorAbatimento * 100);
            //Identificação do Título da Empresa/Número da Fatura
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
            // Keeps the caller's original protest code before the zero default is stored on the
            // boleto; the non-protest branch uses this saved value.
            int codigoProtesto = boleto.CodigoProtesto;
            if (boleto.CodigoProtesto == 0)
                boleto.CodigoProtesto = 3;

            // With Protesto set, the code (3 if it was 0) and NumeroDiasProtesto as two digits are
            // written.
            if (boleto.Protesto)
            {
                //Código para protesto
                //1 – Protestar (Dias Corridos)
                //2 – Protestar ( Dias Úteis)
                //3 – Não Protestar
                stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.CodigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                stringBuilderRetorno.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                // Without Protesto, the saved code is written except that 1 becomes "3". Example:
                // 0 writes "0", 2 writes "2", 1 writes "3"; the day count is always "00".
                if (codigoProtesto != 1)
                    stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(codigoProtesto.ToString(), 1, "0", AlinhametoValor.Direita));
                else
                    stringBuilderRetorno.Append("3");

                stringBuilderRetorno.Append("00");
            }

            //Código para Baixa/Devolução
            //1 – Baixar/Devolver
            //2 - Não Baixar/Não Devolver
            stringBuilderRetorno.Append("0");
            // Three zero digits follow the write-off code "0".
            stringBuilderRetorno.Append("000");
            //Código da moeda
            //09- Real (R$)
            stringBuilderRetorno.Append("09");

            // Layout version "103" writes the fixed contract literal and a "1"; any other version
            // writes ten zeros and a blank.
            if (boleto.VersaoLayout == "103")
            {
                //Número do Contrato da Operação de Crédito
                stringBuilderRetorno.Append("0000805076");
                //Tipo de Cobrança
                stringBuilderRetorno.Append("1");
            }
            else
            {
                stringBuilderRetorno.Append("0000000000");
                stringBuilderRetorno.Append(" ");
            }

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// Detail segment Q: payer and guarantor data. The address joins Cli_Endereco, Cli_Numero
        /// and Cli_Complemento with spaces, trims the result and upper-cases it into 40 characters;
        /// the CEP keeps only its digits.
        /// </summary>
        private String GerarDetalheSegmentoQ(MV_Boleto boleto, ref Int32 sequencial)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            // Shares the counter with segment P, so the Q record of a boleto is always numbered
            // one more than its P record.
            sequencial++;
            //Identificação do registro header de lote
            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //Numeração sequencial do lote no arquivo (zero)
            stringBuilderRetorno.Append("0001");
            //Identificação do registro
            stringBuilderRetorno.Append("3");
            //Número sequencial de registro no lote
            stringBuilderRetorno.AppendFormat("{0:00000}", sequencial);
            //Código do segmento do registro detalhe
            stringBuilderRetorno.Append("Q");
            //Uso exclusivo FEBRABAN/CNAB
            stringBuilderRetorno.Append(" ");
            //Código de movimento
            stringBuilderRetorno.Append("01");

            //Identificação do sacado
            stringBuilderRetorno.Append((boleto.Cli_CPFCNPJ?.Length <= 11 ? "1" : "2"));
            //Número de inscrição do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
            //Nome do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());
            //Endereco do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
            //Bairro do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_Bairro, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            //Cep do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));
            //Cidade do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_Cidade, 15, " ", AlinhametoValor.Esquerda).ToUpper());
            //Unidade da Federação do sacado
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Cli_Estado, 2, " ", AlinhametoValor.Esquerda));

            // A guarantor is written only when its name is not blank. Unlike the payer's name, the
            // guarantor's name is not upper-cased.
            if (!String.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial))
            {
                //Identificação do sacador/avalista
                stringBuilderRetorno.Append((boleto.Aval_CPFCNPJ?.Length <= 11 ? "1" : "2"));
                //Número de Inscrição do Sacador/avalista
                stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 15, "0", AlinhametoValor.Direita));
                //Nome do Sacador/Avalista
                stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(boleto.Aval_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                //Identificação do sacador/avalista
                stringBuilderRetorno.Append("0");
                //Número de Inscrição do Sacador/avalista
                stringBuilderRetorno.Append("000000000000000");
                //Nome do Sacador/Avalista
                stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
            }

            //Código do banco correspondente
            stringBuilderRetorno.Append("000");
            //Nosso número no Banco correspondente
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 28, " ", AlinhametoValor.Direita));

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// Detail segment R holds the fine (Multa); it is built only for boletos with a positive
        /// Multa.
        /// </summary>
        private String GerarDetalheSegmentoR(MV_Boleto boleto, ref Int32 sequencial)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            sequencial++;
            //Identificação do registro header de lote
            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //Numeração sequencial do lote no arquivo (zero)
            stringBuilderRetorno.Append("0001");
            //Identificação do registro
            stringBuilderRetorno.Append("3");
            //Número sequencial de registro no lote
            stringBuilderRetorno.AppendFormat("{0:00000}", sequencial);
            //Código do segmento do registro detalhe
            stringBuilderRetorno.Append("R");
            //Uso exclusivo FEBRABAN/CNAB
            stringBuilderRetorno.Append(" ");
            //Código de movimento
            stringBuilderRetorno.Append("01");
            // Forty-eight zeros fill the positions before the fine code.
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 48, "0", AlinhametoValor.Esquerda));

            //Código da Multa
            //1 -Valor fixo
            //2 – Percentual
            stringBuilderRetorno.Append("2");

            // Version "103" writes a zero date and Multa times 100; other versions write
            // DataVencimento and Multa times 10. Example: Multa 2 gives 200 or 20.
            if (boleto.VersaoLayout == "103")
            {
                stringBuilderRetorno.Append("00000000");
                stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.Multa * 100);
            }
            else
            {
                //Data da multa
                //(Multa percentual)
                stringBuilderRetorno.AppendFormat("{0:ddMMyyyy}", boleto.DataVencimento);
                //Taxa de Multa Percentual
                stringBuilderRetorno.AppendFormat("{0:000000000000000}", boleto.Multa * 10);
            }

            // Trailing fillers bring the record to its full width: 90 blanks, 16 zeros, 12 zeros
            // and 33 blanks.
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 90, " ", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 16, "0", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 12, "0", AlinhametoValor.Esquerda));
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 33, " ", AlinhametoValor.Esquerda));

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// Batch trailer (record type "5"); needs the final detail count from the shared counter.
        /// </summary>
        private String GerarTrailerLote(MV_Boleto boleto, Int32 sequencial)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();
            // Sums Valor over every boleto in the remittance and rounds to 2 places. Example:
            // 100.50 + 49.50 gives 150.00, written as 15000 padded to 17 digits.
            Decimal total = _remessaBoleto.Boletos.Sum(x => x.Valor).Round(2);

            //Identificação do registro header de lote
            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //Numeração sequencial do lote no arquivo (zero)
            stringBuilderRetorno.Append("0001");
            //Identificação do registro
            stringBuilderRetorno.Append("5");
            //Uso exclusivo FEBRABAN/CNAB (Filler)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            //Quantidade de registros no lote - Header Lote + Detalhe + Trailer Lote
            stringBuilderRetorno.AppendFormat("{0:000000}", sequencial + 2);
            //Quantidade de títulos em cobrança
            stringBuilderRetorno.AppendFormat("{0:000000}", _remessaBoleto.Boletos.Count);
            //Valor dos Títulos em Carteira (PIC)
            stringBuilderRetorno.AppendFormat("{0:00000000000000000}", total * 100);
            //Filler (ver observação 12)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //Filler (ver observação 12)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            //Filler (ver observação 12)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //Filler (ver observação 12)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            //Filler (ver observação 12)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //Filler (ver observação 12)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 17, "0", AlinhametoValor.Esquerda));
            //Filler
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            //Uso exclusivo FEBRABAN/CNAB
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 117, " ", AlinhametoValor.Esquerda));

            return stringBuilderRetorno.ToString();
        }

        /// <summary>
        /// File trailer (record type "9") for the single batch this generator writes.
        /// </summary>
        private String GerarTrailer(MV_Boleto boleto, Int32 sequencial)
        {
            StringBuilder stringBuilderRetorno = new StringBuilder();

            //Código do Banco na Compensação
            stringBuilderRetorno.AppendFormat("{0:000}", boleto.NumeroBanco);
            //Lote de Serviço
            stringBuilderRetorno.Append("9999");
            //Tipo de Registro
            stringBuilderRetorno.Append("9");
            //Uso Exclusivo Banrisul
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
            //Quantidade de Lotes do Arquivo
            stringBuilderRetorno.Append("000001");
            //Quantidade de Registros do Arquivo
            stringBuilderRetorno.AppendFormat("{0:000000}", sequencial + 4);
            //Quantidade de Contas para Conciliação (Lotes)
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
            //Uso Exclusivo FEBRABAN/CNAB
            stringBuilderRetorno.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));

            // The record count is sequencial + 4, covering the file header, batch header, batch
            // trailer and this trailer. Example: 5 details give 000009.
            return stringBuilderRetorno.ToString();
        }
    }
}
