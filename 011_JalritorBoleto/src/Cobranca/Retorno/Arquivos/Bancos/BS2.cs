/*
 * Reads a bank return file from the configured path and turns each 400-character detail record
 * into an MV_Titulos entry, in file order. Carregar hands the work to CarregarRetornoBoleto. That
 * method copies fixed-position fields into a new title. When the occurrence code is both in the
 * liquidation list and one of 06, 07, 08, 09 or 16, it also adds settlement dates, the paid value,
 * the text from RetornaTipoRetorno and the Baixa flag. CarregarRetornoTarifa reads the same file
 * as T and U segments in two passes, first gathering excluded nosso números and then emitting
 * tariff entries.
 */
namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    using Evvavex.Util;
    using Jalritor.Boleto.Cobranca.Retorno.Entidades;
    using System;
    using System.Collections.Generic;
    using System.IO;

    public class BS2 : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            return CarregarRetornoBoleto();
        }

        #region Métodos privados

        /// <summary>
        /// Reads the file once and builds the list as it goes. Amounts are stored in cents and
        /// divided by 100 as they are read.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstRetorno = new List<MV_Titulos>();
            // Holds the title being filled. It is replaced with a fresh object on every accepted
            // detail line, so no field carries over between records.
            MV_Titulos DadosRetorno = new MV_Titulos();
            string strLinha = string.Empty;
            decimal decPagamento = 0;
            string strDataMovimento = string.Empty;

            // Passes the configured liquidation codes with no 240 default and a 400 default of
            // five codes. Only the CodigosLiquidacao400 list of the result is consulted below.
            Entidades.MV_CodigosLiquidacao dadosLiquidacao = Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, null, new List<string>() { "06", "07", "08", "09", "16" }); // Liquidação Normal e outros

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    strLinha = sr.ReadLine();
                    if (strLinha == null)
                        break;

                    // NUL characters are removed before the length check, so a line padded with
                    // them can still measure 400. For example, a 402-character line holding two
                    // NULs is accepted.
                    strLinha = strLinha.Replace(Convert.ToChar(0).ToString(), "");

                    // Lines of any other length are skipped without error.
                    if (strLinha.Length == 400)
                    {
                        // Only record type 1 becomes a title. Any other record type, such as a
                        // header or trailer, is skipped.
                        if (ConversorHelper.Int(TextoHelper.Substring(strLinha, 0, 1)) != 1)
                            continue;

                        DadosRetorno = new MV_Titulos();
                        DadosRetorno.OcorrenciaCodigoRetorno = TextoHelper.Substring(strLinha, 109, 2);
                        DadosRetorno.OcorrenciaCodigoMotivo = TextoHelper.Substring(strLinha, 377, 1);
                        DadosRetorno.Layout = Layout.CNAB_400;
                        DadosRetorno.Numero = TextoHelper.Substring(strLinha, 119, 10).Trim();
                        DadosRetorno.NossoNumero = TextoHelper.Substring(strLinha, 59, 11).Trim();
                        // Amounts carry two implied decimal places: a parsed value of 12345
                        // becomes 123.45.
                        DadosRetorno.Valor = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 153, 13)) / 100;
                        // Dates are rebuilt as day/month/year text before conversion. The pieces
                        // 05, 03 and 2024 give "05/03/2024".
                        DadosRetorno.DataVencimento = ConversorHelper.Date(string.Concat(TextoHelper.Substring(strLinha, 145, 2), @"/", TextoHelper.Substring(strLinha, 147, 2), @"/", TextoHelper.Substring(strLinha, 149, 4)));
                        DadosRetorno.ValorRecebido = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 252, 13)) / 100);
                        DadosRetorno.Juros = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 265, 13)) / 100);
                        DadosRetorno.Multa = 0;
                        DadosRetorno.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 240, 12)) / 100;
                        DadosRetorno.DataPagamento = ConversorHelper.Date(string.Concat(TextoHelper.Substring(strLinha, 111, 2), @"/", TextoHelper.Substring(strLinha, 113, 2), @"/", TextoHelper.Substring(strLinha, 115, 4)));
                        DadosRetorno.DataOcorrencia = DadosRetorno.DataPagamento;

                        // Only the five settlement codes keep a payment date; every other code
                        // sets DataPagamento to null. DataOcorrencia still keeps the date for
                        // every code.
                        if (TextoHelper.Substring(strLinha, 109, 2) != "06" && TextoHelper.Substring(strLinha, 109, 2) != "07" && TextoHelper.Substring(strLinha, 109, 2) != "08" && TextoHelper.Substring(strLinha, 109, 2) != "09" && TextoHelper.Substring(strLinha, 109, 2) != "16")
                            DadosRetorno.DataPagamento = null;

                        // For code 28 the amount in the received-value field becomes the title
                        // value and ValorRecebido is zeroed, so it is not counted as money
                        // received.
                        if (TextoHelper.Substring(strLinha, 109, 2) == "28")
                        {
                            DadosRetorno.Valor = DadosRetorno.ValorRecebido;
                            DadosRetorno.ValorRecebido = 0;
                        }

                        // The title is listed before the liquidation filter, so every detail
                        // record yields an entry whether or not it settles.
                        lstRetorno.Add(DadosRetorno);

                        if (!dadosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(strLinha, 109, 2)))
                            continue;

                        // A configured code outside these five passes the previous check but still
                        // gets no settlement data here.
                        if (TextoHelper.Substring(strLinha, 109, 2) == "06" || TextoHelper.Substring(strLinha, 109, 2) == "07" || TextoHelper.Substring(strLinha, 109, 2) == "08" || TextoHelper.Substring(strLinha, 109, 2) == "09" || TextoHelper.Substring(strLinha, 109, 2) == "16")
                        {
                            //liquidação

                            decPagamento = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 252, 13)); // valor recebido no banco
                            if (decPagamento > 0)
                                decPagamento = decPagamento / 100;

                            // The movement date has a two-digit year prefixed with 20: 15, 03 and
                            // 24 give "15/03/2024". A blank or zero field falls back to the
                            // four-digit payment date at 111.
                            strDataMovimento = string.Concat(TextoHelper.Substring(strLinha, 295, 2), @"/", TextoHelper.Substring(strLinha, 297, 2), @"/20", TextoHelper.Substring(strLinha, 299, 2));
                            if (strDataMovimento == "00/00/0000" || strDataMovimento == "  /  /20  " || strDataMovimento == "00/00/2000")
                                strDataMovimento = string.Concat(TextoHelper.Substring(strLinha, 111, 2), @"/", TextoHelper.Substring(strLinha, 113, 2), @"/", TextoHelper.Substring(strLinha, 115, 4));

                            // The text is normalized to dd/MM/yyyy. A result of DateTime.MinValue,
                            // or any exception from the conversion, replaces it with today's date.
                            try
                            {
                                DateTime paymentDate = ConversorHelper.Date(strDataMovimento);
                                if (paymentDate == DateTime.MinValue)
                                    strDataMovimento = DateTime.Now.ToString("dd/MM/yyyy");
                                else
                                    strDataMovimento = paymentDate.ToString("dd/MM/yyyy");
                            }
                            catch (Exception)
                            {
                                strDataMovimento = DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            DadosRetorno.TipoRetorno = this.RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(strLinha, 109, 2)));
                            DadosRetorno.DataCredito = ConversorHelper.Date(strDataMovimento);

                            // The bank-side payment date prefers DataOcorrencia. It uses the
                            // movement date only when DataOcorrencia converts to
                            // DateTime.MinValue.
                            if (ConversorHelper.Date(DadosRetorno.DataOcorrencia) == DateTime.MinValue)
                                DadosRetorno.DataPagamentoBoleto = ConversorHelper.Date(strDataMovimento);
                            else
                                DadosRetorno.DataPagamentoBoleto = ConversorHelper.Date(DadosRetorno.DataOcorrencia);

                            DadosRetorno.DataTarifa = ConversorHelper.Date(strDataMovimento);
                            DadosRetorno.ValorPago = decPagamento;
                            DadosRetorno.Baixa = true;
                        }
                    }
                }
            }

            return lstRetorno;
        }

        /// <summary>
        /// Returns one entry per title with a nonzero tariff, marked Tarifa = true. The amount is
        /// the sum of the 198/15 field of its T segment and the 107/15 field of its U segment.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> lstRetorno = new List<MV_Titulos>();

            string strLinha = string.Empty;
            string strNossoNumero = string.Empty;
            string strNumeroDocumento = string.Empty;
            string strDataMovimento = string.Empty;
            string strDataOperacao = string.Empty;
            string strCodOcorrencia = string.Empty;
            decimal decTarifa = 0;
            string strDataTarifa = string.Empty;
            // Holds the nosso números of titles whose T segment carries a code from
            // Arquivos.CodigosMovimentoBaixa(). It is filled in the first pass and consulted in
            // the second.
            List<string> lstTitulosChequeCompensado = new List<string>();
            // Stays true while the current title is excluded. This suppresses its U amount and any
            // emission until the next T segment resets it.
            bool strProximoTituloCorreto = false;

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                // The first pass reads the whole file only to fill the exclusion list. A title is
                // therefore excluded in the second pass even on T lines whose own code is not a
                // write-off code.
                while (sr.BaseStream.CanRead)
                {
                    strLinha = sr.ReadLine();
                    if (strLinha == null)
                        break;

                    if (TextoHelper.Substring(strLinha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(strLinha, 15, 2)))
                    {
                        //titulos que dao baixa
                        strNossoNumero = TextoHelper.Substring(strLinha, 37, 20).Trim();
                        lstTitulosChequeCompensado.Add(strNossoNumero);
                        strNossoNumero = string.Empty;
                    }
                }
            }

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    strLinha = sr.ReadLine();
                    if (strLinha == null)
                        break;

                    // A header line (character at 7 is 0) sets the fallback date for every tariff
                    // that follows. A zero or blank date clears it.
                    if (TextoHelper.Substring(strLinha, 7, 1) == "0")
                    {
                        //header
                        strDataOperacao = TextoHelper.Substring(strLinha, 143, 2) + @"/" + TextoHelper.Substring(strLinha, 145, 2) + @"/" + TextoHelper.Substring(strLinha, 147, 4);
                        if (strDataOperacao != "00/00/0000" && strDataOperacao != "  /  /    ")
                            strDataMovimento = strDataOperacao;
                        else
                            strDataMovimento = string.Empty;
                    }

                    strCodOcorrencia = TextoHelper.Substring(strLinha, 15, 2);

                    if (TextoHelper.Substring(strLinha, 13, 1) == "T") //segmento T  - passa o numero do titulo e nossonumero
                    {
                        strNossoNumero = TextoHelper.Substring(strLinha, 37, 20).Trim(); // nosso numero
                        if (!lstTitulosChequeCompensado.Contains(strNossoNumero) || strCodOcorrencia == "28")
                        {
                            strNumeroDocumento = TextoHelper.Substring(strLinha, 58, 15).Trim();
                            decTarifa = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 198, 15));
                            strProximoTituloCorreto = false;
                        }
                        else
                        {
                            strProximoTituloCorreto = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(strLinha, 13, 1) == "U") //segmento U
                        {
                            if (!strProximoTituloCorreto)
                            {
                                strDataOperacao = TextoHelper.Substring(strLinha, 137, 2) + @"/" + TextoHelper.Substring(strLinha, 139, 2) + @"/" + TextoHelper.Substring(strLinha, 141, 4);
                                if (strDataOperacao == "00/00/0000" || strDataOperacao == "  /  /    ")
                                    strDataTarifa = string.Empty;
                                else
                                    strDataTarifa = strDataOperacao;

                                // Date fallbacks run in order: the U segment's own date, then the
                                // header date, then today.
                                if (strDataTarifa == "")
                                    strDataTarifa = strDataMovimento;

                                if (strDataTarifa == "")
                                    strDataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                                // The U amount is added to the T amount: 150 from T plus 250 from
                                // U gives 400, which becomes 4.00 when emitted.
                                decTarifa += ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 107, 15));
                            }
                        }

                        // Any non-T line reaches this check, not only U segments. The first such
                        // line after a T with a nonzero total emits the entry, and excluded titles
                        // emit nothing.
                        if (decTarifa == 0 | strProximoTituloCorreto)
                            continue;

                        decTarifa = decTarifa / 100;

                        // An entry emitted on a line that is not a U segment uses the date kept
                        // from the last U segment.
                        lstRetorno.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = strNumeroDocumento,
                            NossoNumero = strNossoNumero,
                            ValorTarifa = decTarifa,
                            DataTarifa = ConversorHelper.Date(strDataTarifa)
                        });

                        strNossoNumero = string.Empty;
                        strNumeroDocumento = string.Empty;
                        decTarifa = 0;
                    }
                }
            }

            return lstRetorno;
        }

        /// <summary>
        /// Maps codes 6, 7, 8, 9 and 16 to their descriptions. Any other code returns an empty
        /// string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação Normal";
                case 7:
                    return "Liquidação após Baixa";     //É a liquidação ocorrida depois do título ter sido baixado.
                case 8:
                    return "Liquidação em Cartório";   //É o pagamento do boleto em cartório por negociação diretamente entre Sacado e Cedente.
                case 9:
                    return "Baixa Simples";    //Baixa de um título quando o seu pagamento não é obrigatório.
                case 16:
                    return "Liquidação por Compensação (Pago em Outro Banco)"; //É o recebimento do título pela rede de compensação.
                default:
                    return string.Empty;
            }
        }

        #endregion
    }
}
