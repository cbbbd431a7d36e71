/*
 * Builds a fixed-width remittance file from a header record, one or more detail records per boleto
 * and a trailer, joined by line breaks. Gerar takes the file name and extension from the first
 * boleto and the file type, asks GerarRemessa for the content, and writes it to disk if the
 * request asks for that. GerarRemessa passes one sequence counter by reference through the header,
 * detail and trailer builders in that order, so the last six digits of each record give its
 * position in the file. Several fields change with the boleto's BancoVinculado value.
 */
using System;
using System.Linq;
using System.Text;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Jalritor.Boleto.Cobranca.Entidades;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Remessa.Bradesco.Layouts
{
    internal class CNAB400
    {
        /// <summary>
        /// Set once by the constructor, then read by the file naming, the header and the detail
        /// loop.
        /// </summary>
        MV_RemessaBoleto _remessaBoleto;

        internal CNAB400(MV_RemessaBoleto remessaBoleto)
        {
            _remessaBoleto = remessaBoleto;
        }

        /// <summary>
        /// Conteudo is set on every successful call. Nome and Extensao stay unset for a TipoArquivo
        /// other than Sistema or Finnet, and Diretorio stays unset unless GravarArquivo is true.
        /// </summary>
        internal MV_Arquivo Gerar()
        {
            MV_Arquivo arquivo = new MV_Arquivo();

            try
            {
                // Only the first boleto supplies the naming and header fields, while the detail
                // loop later walks every boleto.
                MV_Boleto boleto = _remessaBoleto.Boletos.FirstOrDefault();

                switch (_remessaBoleto.TipoArquivo)
                {
                    case TipoArquivo.Sistema:

                        // BancoVinculado 7 gets .REM and every other value gets .CRM; the same
                        // string feeds both the name and the enum choice.
                        string extencao = boleto.BancoVinculado == 7 ? ".REM" : ".CRM";

                        arquivo.Extensao = extencao == ".REM" ? Extencion.REM : Extencion.CRM;
                        // ddMM is day then month, so day 5 of month 3 gives CB0503AB.CRM for any
                        // bank other than 7.
                        arquivo.Nome = string.Format("CB{0:ddMM}AB{1}", DateTime.Now, extencao);
                        break;

                    case TipoArquivo.Finnet:

                        // Joins a three-digit zero-filled bank number, a dot, the account text,
                        // the date as ddMMyy and the Finnet sequence, so bank number 7 starts the
                        // name with COB.007.
                        arquivo.Nome = string.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM",
                            boleto.NumeroBancoNomenclaturaFinnet,
                            boleto.ContaCedenteNomenclaturaFinnet,
                            DateTime.Now,
                            _remessaBoleto.SequencialCobrancaFinnet);

                        arquivo.Extensao = Extencion.REM;
                        break;
                }

                // The boleto passed here feeds only the header; the detail records come from the
                // full list in _remessaBoleto.
                arquivo.Conteudo = GerarRemessa(boleto);

                // Diretorio is filled only when the request asks for the file to be written.
                if (_remessaBoleto.GravarArquivo)
                    arquivo.Diretorio = UtilBoleto.FuncoesHelper.GravarArquivoDisco(arquivo.Conteudo, arquivo.Nome, arquivo.Extensao);
            }
            catch (Exception ex)
            {
                // Any failure is rethrown as a plain Exception with the same message, with the
                // original kept as InnerException.
                throw new Exception(ex.Message, ex);
            }

            return arquivo;
        }

        /// <summary>
        /// The order matters. The header must come first so it takes sequence 1, then the details,
        /// then the trailer with the highest number. GerarDetalhe already ends each record with a
        /// line break, so its output is appended without one. For example, with two boletos where
        /// the first has an abatimento, the header is 1, the records are 2, 3 and 4, and the
        /// trailer is 5.
        /// </summary>
        string GerarRemessa(MV_Boleto boleto)
        {
            StringBuilder arquivoRemessa = new StringBuilder();
            int sequencial = 0;

            arquivoRemessa.AppendLine(GerarHeader(boleto, ref sequencial));
            arquivoRemessa.Append(GerarDetalhe(ref sequencial));
            arquivoRemessa.AppendLine(GerarTrailer(ref sequencial));

            return arquivoRemessa.ToString();
        }

        #region Header

        /// <summary>
        /// When FormataCampo returns exactly the width it is given, the fields add up to 400
        /// characters. The counter is 1 here because the header is built first.
        /// </summary>
        string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder header = new StringBuilder();
            sequencial += 1;

            header.Append("0");
            header.Append("1");
            header.Append("REMESSA");
            header.Append("01");
            header.Append(FuncoesHelper.FormataCampo("COBRANCA", 15, " ", AlinhametoValor.Esquerda));

            // Twenty-character zero-filled company identifier: BancoVinculado 9 uses
            // ContaFaturizacao, 12 uses the first seven characters of CodigoCedente, and any other
            // value uses the whole CodigoCedente.
            switch (boleto.BancoVinculado)
            {
                case 9: header.Append(FuncoesHelper.FormataCampo(boleto.ContaFaturizacao, 20, "0", AlinhametoValor.Direita)); break;
                case 12: header.Append(FuncoesHelper.FormataCampo(TextoHelper.Substring(boleto.CodigoCedente, 0, 7), 20, "0", AlinhametoValor.Direita)); break;
                default: header.Append(FuncoesHelper.FormataCampo(boleto.CodigoCedente, 20, "0", AlinhametoValor.Direita)); break;
            }

            header.Append(FuncoesHelper.FormataCampo(boleto.Emi_RazaoSocial, 30, " ", AlinhametoValor.Esquerda));
            // Bank 12 gets its own three-digit code and 15-character name, and every other value
            // gets the same fixed pair.
            header.Append(boleto.BancoVinculado == 12 ? "712" : "237");
            header.Append(boleto.BancoVinculado == 12 ? FuncoesHelper.FormataCampo("OURINVEST", 15, " ", AlinhametoValor.Esquerda) : FuncoesHelper.FormataCampo("BRADESCO", 15, " ", AlinhametoValor.Esquerda));
            header.AppendFormat("{0:ddMMyy}", DateTime.Now);
            header.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Esquerda));
            header.Append("MX");
            // SequenciaArquivo is zero-filled to seven digits, so 42 becomes 0000042.
            header.AppendFormat("{0:0000000}", _remessaBoleto.SequenciaArquivo);
            header.Append(FuncoesHelper.FormataCampo(" ", 277, " ", AlinhametoValor.Esquerda));
            header.AppendFormat("{0:000000}", sequencial);

            return header.ToString();
        }

        #endregion

        #region Detalhes

        /// <summary>
        /// Writes records for every boleto in list order and shares the caller's counter, so the
        /// numbering carries on after the header.
        /// </summary>
        string GerarDetalhe(ref int sequencial)
        {
            StringBuilder detalhe = new StringBuilder();

            foreach (var boleto in _remessaBoleto.Boletos)
            {
                detalhe.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));

                // A second detail record, with occurrence 04 and the abatimento amount, follows
                // only when there is an abatimento and the bank is not 12.
                if (boleto.ValorAbatimento > 0 && !(boleto.BancoVinculado == 12))
                    detalhe.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));

                // Bank 12 always gets a type-2 invoice record after its detail instead, and never
                // an abatimento record.
                if (boleto.BancoVinculado == 12)
                    detalhe.AppendLine(GerarRegistroNotaFiscal(boleto, ref sequencial));
            }

            return detalhe.ToString();
        }

        /// <summary>
        /// Builds one type-1 record. With abatimento set, the same boleto is written again with
        /// occurrence 04 and ValorAbatimento in the last value field; otherwise it gets 01 and
        /// zeros there. For banks other than 12, the fields total 400 characters before the
        /// optional bank-2 suffix.
        /// </summary>
        string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
        {
            StringBuilder boletoRemessa = new StringBuilder();
            sequencial += 1;

            boletoRemessa.Append("1");
            boletoRemessa.Append(FuncoesHelper.FormataCampo("0", 19, "0", AlinhametoValor.Esquerda));
            boletoRemessa.Append("0");

            #region Carteira e Conta          

            boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Carteira, 3, "0", AlinhametoValor.Direita));

            // The carteira takes 3 characters. Bank 8 fills the next 13 with zeros, and the
            // default branch also gives 13 (5 agency, 7 account, 1 digit). Bank 12 writes 00001
            // and then CodigoCedente without padding, so the width here follows that code's
            // length.
            if (boleto.BancoVinculado == 8)
            {
                boletoRemessa.Append(FuncoesHelper.FormataCampo("0", 13, "0", AlinhametoValor.Direita));
            }
            else if (boleto.BancoVinculado == 12)
            {
                boletoRemessa.Append("00001");
                boletoRemessa.Append(boleto.CodigoCedente);
            }
            else
            {
                boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Agencia, 5, "0", AlinhametoValor.Direita));
                boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Conta, 7, "0", AlinhametoValor.Direita));
                boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.DigitoConta, 1, "0", AlinhametoValor.Direita));
            }

            #endregion

            #region Título

            boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 25, " ", AlinhametoValor.Esquerda));
            boletoRemessa.Append("000");

            // A positive Multa writes flag 2 and the rate times 100 in four digits, so 2.5 becomes
            // 0250; otherwise it writes flag 0 and zeros.
            if (boleto.Multa > 0)
            {
                boletoRemessa.Append("2");
                boletoRemessa.AppendFormat("{0:0000}", boleto.Multa * 100);
            }
            else
            {
                boletoRemessa.Append("0");
                boletoRemessa.Append("0000");
            }

            // Both branches give 12 characters: the cedente's NossoNumero zero-filled, or 11 zeros
            // and a space when the bank issues the boleto.
            switch (boleto.Emitente)
            {
                case Emitente.Cedente:
                    boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.NossoNumero, 12, "0", AlinhametoValor.Direita));
                    break;
                case Emitente.Banco:
                    boletoRemessa.Append(FuncoesHelper.FormataCampo("0", 11, "0", AlinhametoValor.Direita));
                    boletoRemessa.Append(" ");
                    break;
            }

            boletoRemessa.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));

            // Bank 12 always writes 0; the others write 2 for cedente-issued and 1 for bank-issued
            // boletos.
            if (boleto.BancoVinculado == 12)
                boletoRemessa.Append("0");
            else
            {
                switch (boleto.Emitente)
                {
                    case Emitente.Cedente:
                        boletoRemessa.Append("2");
                        break;
                    case Emitente.Banco:
                        boletoRemessa.Append("1");
                        break;
                }
            }

            boletoRemessa.Append(" ");

            // Bank 5 drops the first two characters of NumeroDocumento, so AB12345 is written as
            // 12345 padded to 10; other banks leave the field blank.
            if (boleto.BancoVinculado == 5)
                boletoRemessa.Append(FuncoesHelper.FormataCampo(TextoHelper.Substring(boleto.NumeroDocumento, 2, boleto.NumeroDocumento.Length - 2), 10, " ", AlinhametoValor.Esquerda));
            else
                boletoRemessa.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Esquerda));

            boletoRemessa.Append(" ");
            boletoRemessa.Append(" ");
            boletoRemessa.Append("  ");
            boletoRemessa.Append(abatimento ? "04" : "01");
            boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.NumeroDocumento, 10, " ", AlinhametoValor.Esquerda));

            boletoRemessa.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); 
            // Amounts go out in cents over 13 digits, so 150.75 becomes 0000000015075.
            boletoRemessa.AppendFormat("{0:0000000000000}", boleto.Valor * 100);
            boletoRemessa.Append("000");
            boletoRemessa.Append("00000");
            // BancoVinculado 7 writes 02 here and all others write 01.
            boletoRemessa.Append(boleto.BancoVinculado == 7 ? "02" : "01");
            boletoRemessa.Append("N");
            boletoRemessa.AppendFormat("{0:ddMMyy}", boleto.DataDocumento);

            // The protest code and the day count take two digits each, or 0000 when there is no
            // protest.
            if (boleto.Protesto)
            {
                boletoRemessa.AppendFormat("{0:00}", boleto.CodigoProtesto);
                boletoRemessa.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
            }
            else
            {
                boletoRemessa.Append("00");
                boletoRemessa.Append("00");
            }

            // Takes JurosMora percent of Valor, spreads it over 30 days and writes it in cents.
            // Valor 300 and JurosMora 3 give 9 / 30 = 0.30, written as 0000000000030.
            boletoRemessa.AppendFormat("{0:0000000000000}", ((boleto.Valor * boleto.JurosMora / 100) / 30) * 100);
            boletoRemessa.Append("000000");
            boletoRemessa.Append("0000000000000");
            boletoRemessa.Append("0000000000000");

            // Only the abatimento record carries the discount in cents; the regular record keeps
            // this field at zero.
            if (abatimento)
                boletoRemessa.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100);
            else
                boletoRemessa.Append("0000000000000");
            #endregion

            //Sacado
            boletoRemessa.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "01" : "02");
            // The type flag just above is 01 for up to 11 characters and 02 otherwise, including a
            // null document, because a lifted comparison with null is false.
            boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
            boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_NomeRazaoSocial, 40, " ", AlinhametoValor.Esquerda).ToUpper());

            // Both branches take 52 characters. Bank 12 splits them into 38 for the address, 12
            // for the city and 2 for the state; the others give 40 to the joined address and leave
            // 12 blank. Null parts join as empty text before trimming.
            if (boleto.BancoVinculado == 12)
            {
                boletoRemessa.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 38, " ", AlinhametoValor.Esquerda).ToUpper());
                boletoRemessa.Append(FuncoesHelper.FormataCampo((boleto.Cli_Cidade ?? "").Trim(), 12, " ", AlinhametoValor.Esquerda).ToUpper());
                boletoRemessa.Append(FuncoesHelper.FormataCampo((boleto.Cli_Estado ?? "").Trim(), 2, " ", AlinhametoValor.Esquerda).ToUpper());
            }
            else
            {
                boletoRemessa.Append(FuncoesHelper.FormataCampo((boleto.Cli_Endereco + " " + boleto.Cli_Numero + " " + boleto.Cli_Complemento).Trim(), 40, " ", AlinhametoValor.Esquerda).ToUpper());
                boletoRemessa.Append(FuncoesHelper.FormataCampo(" ", 12, " ", AlinhametoValor.Esquerda));
            }

            // The postal code keeps digits only and is fitted to 8 characters with zero fill,
            // aligned left unlike the other numeric fields.
            boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Cli_CEP.SomenteNumeros(), 8, "0", AlinhametoValor.Esquerda));

            //Avalista
            boleto.Aval_CPFCNPJ = boleto.Aval_CPFCNPJ.SomenteNumeros();
            // The line above writes the digits-only value back onto the boleto, which changes the
            // caller's object and means the switch measures digits only. Both branches write 60
            // characters: 14 + 2 + 44 here and 15 + 2 + 43 below.
            if (boleto.BancoVinculado == 12)
            {
                switch (boleto.Aval_CPFCNPJ?.Length)
                {
                    case 14:        // CNPJ completo
                        boletoRemessa.Append(boleto.Aval_CPFCNPJ);
                        break;
                    case 11:        // CPF
                        // An 11-digit personal number is zero-filled on the left to bank 12's
                        // 14-wide field.
                        boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.Aval_CPFCNPJ, 14, "0", AlinhametoValor.Direita));
                        break;
                    default:
                        boletoRemessa.Append(FuncoesHelper.FormataCampo(" ", 14, " ", AlinhametoValor.Direita));
                        break;
                }
                boletoRemessa.Append("  ");
                boletoRemessa.Append(FuncoesHelper.FormataCampo(!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial) ? boleto.Aval_NomeRazaoSocial.ToUpper() : string.Empty, 44, " ", AlinhametoValor.Esquerda));
            }
            else
            {
                // A 14-digit document gets a leading zero to reach 15, and any length other than
                // 14 or 11 leaves the field blank.
                switch (boleto.Aval_CPFCNPJ?.Length)
                {
                    case 14:        // CNPJ completo
                        boletoRemessa.Append("0");
                        boletoRemessa.Append(boleto.Aval_CPFCNPJ);
                        break;
                    case 11:        // CPF
                        // An 11-digit document is split after nine digits and four zeros are
                        // inserted, so 12345678901 becomes 123456789000001.
                        boletoRemessa.Append(TextoHelper.Substring(boleto.Aval_CPFCNPJ, 0, 9) + "0000" + TextoHelper.Substring(boleto.Aval_CPFCNPJ, 9, 2));
                        break;
                    default:
                        boletoRemessa.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita));
                        break;
                }
                boletoRemessa.Append("  ");
                boletoRemessa.Append(FuncoesHelper.FormataCampo(!string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial) ? boleto.Aval_NomeRazaoSocial.ToUpper() : string.Empty, 43, " ", AlinhametoValor.Esquerda));
            }

            // The record ends with its six-digit position in the file.
            boletoRemessa.AppendFormat("{0:000000}", sequencial);

            // Bank 2 appends the 44-character NFeID after the sequence number, which makes that
            // record longer than the others.
            if (boleto.BancoVinculado == 2)
                boletoRemessa.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, "0", AlinhametoValor.Esquerda));

            return boletoRemessa.ToString();
        }

        /// <summary>
        /// Type-2 record of 1 + 80 + 44 + 116 + 80 + 73 + 6 = 400 characters that carries only
        /// NFeID and the sequence number, taking its own slot in the shared counter.
        /// </summary>
        string GerarRegistroNotaFiscal(MV_Boleto boleto, ref int sequencial)
        {
            StringBuilder nota = new StringBuilder();
            sequencial += 1;

            nota.Append("2");
            nota.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Esquerda));
            nota.Append(FuncoesHelper.FormataCampo(boleto.NFeID, 44, "0", AlinhametoValor.Esquerda));
            nota.Append(FuncoesHelper.FormataCampo(" ", 116, " ", AlinhametoValor.Esquerda));
            nota.Append(FuncoesHelper.FormataCampo(" ", 80, " ", AlinhametoValor.Esquerda));
            nota.Append(FuncoesHelper.FormataCampo(" ", 73, " ", AlinhametoValor.Esquerda));
            nota.AppendFormat("{0:000000}", sequencial);

            return nota.ToString();
        }

        #endregion

        #region Trailler

        /// <summary>
        /// Built last, so its six-digit number equals the total record count, header included; 1 +
        /// 393 + 6 gives 400 characters.
        /// </summary>
        string GerarTrailer(ref int sequencial)
        {
            StringBuilder trailler = new StringBuilder();
            sequencial += 1;

            trailler.Append("9");
            trailler.Append(FuncoesHelper.FormataCampo(" ", 393, " ", AlinhametoValor.Esquerda));
            trailler.AppendFormat("{0:000000}", sequencial);

            return trailler.ToString();
        }

        #endregion
    }
}
