/*
 * Loads a bank return file into MV_Titulos entries, combining title records with tariff records.
 * Carregar returns the results of CarregarRetornoBoleto followed by those of
 * CarregarRetornoTarifa, and each of them opens the file at the configured path on its own.
 * CarregarRetornoBoleto handles 400-character records and 240-style T/U segment pairs in one loop.
 * For each accepted record it adds a title, and for settlement codes it fills payment data with
 * text from RetornaTipoRetornoLayout400 or RetornaTipoRetornoLayout240. CarregarRetornoTarifa
 * reads the file twice: first it collects excluded nosso números, then it emits one tariff entry
 * per remaining title.
 */
namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    using Evvavex.Util;
    using Jalritor.Boleto.Cobranca.Retorno.Entidades;
    using System;
    using System.Collections.Generic;
    using System.IO;

    public class Bradesco : BancosBase
    {
        /// <summary>
        /// Title entries come first, then tariff entries. A 240 title can therefore appear twice:
        /// once as a title and once with Tarifa set.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> lstRetorno = new List<MV_Titulos>();
            lstRetorno.AddRange(this.CarregarRetornoBoleto());
            lstRetorno.AddRange(this.CarregarRetornoTarifa());
            return lstRetorno;
        }

        #region Métodos privados

        /// <summary>
        /// Accepts both layouts in the same file read. A 400-character line takes the CNAB 400
        /// branch, and any other line is treated as a 240 segment.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstRetorno = new List<MV_Titulos>();
            // Shared across lines. In the 240 branch a T segment creates it, and the following U
            // segment completes and lists it, so the pair must arrive in that order.
            MV_Titulos DadosRetorno = new MV_Titulos();
            string strLinha = string.Empty;
            // Carries the 198/15 value of the last T segment into the next U segment, where it
            // becomes ValorTarifa.
            decimal decDescontos = 0;
            decimal decPagamento = 0;
            string strDataMovimento = string.Empty;

            // Passes defaults of {06} for 240 and {06, 15, 28, 17} for 400 alongside the
            // configured codes. Each branch consults its own list from the result.
            Entidades.MV_CodigosLiquidacao dadosLiquidacao = Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, new List<string>() { "06" }, new List<string>() { "06", "15", "28", "17" }); // Liquidação Normal e em Cartorio

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    strLinha = sr.ReadLine();
                    if (strLinha == null)
                        break;

                    // The length is tested on the line as read, with no characters removed.
                    if (strLinha.Length == 400)
                    {
                        if (ConversorHelper.Int(TextoHelper.Substring(strLinha, 0, 1)) != 1)
                            continue;

                        DadosRetorno = new MV_Titulos();
                        DadosRetorno.OcorrenciaCodigoRetorno = TextoHelper.Substring(strLinha, 108, 2);
                        DadosRetorno.OcorrenciaCodigoMotivo = TextoHelper.Substring(strLinha, 294, 1);
                        DadosRetorno.Layout = Layout.CNAB_400;
                        DadosRetorno.Numero = TextoHelper.Substring(strLinha, 116, 10).Trim();
                        DadosRetorno.NossoNumero = TextoHelper.Substring(strLinha, 70, 12).Trim();
                        DadosRetorno.Valor = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 152, 13)) / 100;
                        // Due and payment dates here have a two-digit year, so the text is built
                        // like "05/03/24". How that year is expanded is left to
                        // ConversorHelper.Date.
                        DadosRetorno.DataVencimento = ConversorHelper.Date(string.Concat(TextoHelper.Substring(strLinha, 146, 2), @"/", TextoHelper.Substring(strLinha, 148, 2), @"/", TextoHelper.Substring(strLinha, 150, 2)));
                        DadosRetorno.ValorRecebido = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 253, 13)) / 100);
                        DadosRetorno.Juros = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 266, 13)) / 100);
                        // Interest, fine and discount are each cent amounts: 0000000001250 becomes
                        // 12.50.
                        DadosRetorno.Multa = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 279, 13)) / 100);
                        DadosRetorno.Desconto = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 240, 13)) / 100);
                        DadosRetorno.DataPagamento = ConversorHelper.Date(string.Concat(TextoHelper.Substring(strLinha, 110, 2), @"/", TextoHelper.Substring(strLinha, 112, 2), @"/", TextoHelper.Substring(strLinha, 114, 2)));
                        DadosRetorno.DataOcorrencia = DadosRetorno.DataPagamento;

                        // Only codes 06 and 15 keep DataPagamento. DataOcorrencia above still
                        // holds the date for every code.
                        if (TextoHelper.Substring(strLinha, 108, 2) != "06" && TextoHelper.Substring(strLinha, 108, 2) != "15")
                            DadosRetorno.DataPagamento = null;

                        // For code 28 the received-value field becomes the title value and
                        // ValorRecebido is zeroed.
                        if (TextoHelper.Substring(strLinha, 108, 2) == "28")
                        {
                            DadosRetorno.Valor = DadosRetorno.ValorRecebido;
                            DadosRetorno.ValorRecebido = 0;
                        }

                        lstRetorno.Add(DadosRetorno);

                        if (!dadosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(strLinha, 108, 2)))
                            continue;

                        // Only 06, 15 and 17 get settlement data. Code 28 is in the default list
                        // but stops here. Code 17 gets an empty TipoRetorno because
                        // RetornaTipoRetornoLayout400 has no case for it.
                        if (TextoHelper.Substring(strLinha, 108, 2) == "06" || TextoHelper.Substring(strLinha, 108, 2) == "15" || TextoHelper.Substring(strLinha, 108, 2) == "17")
                        {
                            //liquidação

                            decPagamento = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 253, 13)); // valor recebido no banco
                            if (decPagamento > 0)
                                decPagamento = decPagamento / 100;

                            // The movement date at 295 gets a 20 prefix. If it is blank or zero,
                            // the payment date at 110 is used with the same prefix, so 10, 05 and
                            // 24 become "10/05/2024".
                            strDataMovimento = string.Concat(TextoHelper.Substring(strLinha, 295, 2), @"/", TextoHelper.Substring(strLinha, 297, 2), @"/20", TextoHelper.Substring(strLinha, 299, 2));
                            if (strDataMovimento == "00/00/2000" || strDataMovimento == "  /  /20  ")
                                strDataMovimento = string.Concat(TextoHelper.Substring(strLinha, 110, 2), @"/", TextoHelper.Substring(strLinha, 112, 2), @"/20", TextoHelper.Substring(strLinha, 114, 2)); //PODE FALTAR O 20 se o codigo retorno for 15 quando a baixa por cartorio foi confirmada no banco

                            // The text is normalized to dd/MM/yyyy. DateTime.MinValue or any
                            // exception from the conversion replaces it with today's date.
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

                            DadosRetorno.TipoRetorno = this.RetornaTipoRetornoLayout400(ConversorHelper.Int(TextoHelper.Substring(strLinha, 108, 2)));
                            DadosRetorno.DataCredito = ConversorHelper.Date(strDataMovimento);

                            // The bank-side payment date prefers DataOcorrencia. It falls back to
                            // the movement date only when DataOcorrencia converts to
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
                    else
                    {
                        // A T segment starts a new title with the document number, the nosso
                        // número at 45/12, the value and a due date with a four-digit year. The
                        // title is listed only when its U segment arrives.
                        if (TextoHelper.Substring(strLinha, 13, 1) == "T")
                        {
                            DadosRetorno = new MV_Titulos();
                            DadosRetorno.OcorrenciaCodigoRetorno = TextoHelper.Substring(strLinha, 15, 2);
                            DadosRetorno.OcorrenciaCodigoMotivo = TextoHelper.Substring(strLinha, 213, 2);
                            DadosRetorno.Layout = Layout.CNAB_240;
                            DadosRetorno.Numero = TextoHelper.Substring(strLinha, 58, 15).Trim();
                            DadosRetorno.NossoNumero = TextoHelper.Substring(strLinha, 45, 12).Trim();
                            DadosRetorno.Valor = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 81, 15)) / 100;
                            DadosRetorno.DataVencimento = ConversorHelper.Date(string.Concat(TextoHelper.Substring(strLinha, 73, 2), @"/", TextoHelper.Substring(strLinha, 75, 2), @"/", TextoHelper.Substring(strLinha, 77, 4)));
                            // Read in cents and scaled, so 150 becomes 1.50.
                            decDescontos = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 198, 15));
                            decDescontos = decDescontos / 100;
                        }

                        // A U segment writes payment data into whichever title DadosRetorno last
                        // held, normally the one opened by the preceding T segment.
                        if (TextoHelper.Substring(strLinha, 13, 1) == "U")
                        {
                            DadosRetorno.ValorRecebido = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 77, 15)) / 100);
                            DadosRetorno.Juros = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 17, 15)) / 100);
                            DadosRetorno.Multa = 0;
                            DadosRetorno.Desconto = (ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 32, 15)) / 100);
                            DadosRetorno.DataPagamento = ConversorHelper.Date(string.Concat(TextoHelper.Substring(strLinha, 137, 2), @"/", TextoHelper.Substring(strLinha, 139, 2), @"/", TextoHelper.Substring(strLinha, 141, 4)));
                            DadosRetorno.DataOcorrencia = DadosRetorno.DataPagamento;

                            // The code is read from the U segment itself, and only 06 and 09 keep
                            // DataPagamento.
                            if (TextoHelper.Substring(strLinha, 15, 2) != "06" && TextoHelper.Substring(strLinha, 15, 2) != "09")
                                DadosRetorno.DataPagamento = null;

                            DadosRetorno.ValorTarifa = decDescontos;
                            lstRetorno.Add(DadosRetorno);
                        }

                        // Lines whose segment letter at 13 is neither T nor U stop here.
                        if (TextoHelper.Substring(strLinha, 13, 1) != "T" && TextoHelper.Substring(strLinha, 13, 1) != "U")
                            continue;

                        // The code is padded to two characters before lookup, so "6" becomes "06".
                        if (!dadosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(strLinha, 15, 2).PadLeft(2, '0')))
                            continue;

                        if (TextoHelper.Substring(strLinha, 13, 1) == "T")
                        {
                            // segmento T serve para pegar o valor do titulo - não gera baixa
                            continue;
                        }
                        else
                        {
                            // Always true at this point, since T lines and lines that are neither
                            // T nor U have already left the loop body.
                            if (TextoHelper.Substring(strLinha, 13, 1) == "U")
                            {
                                decPagamento = ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 77, 15)); // valor recebido no banco

                                if (decPagamento > 0)
                                    decPagamento = decPagamento / 100;

                                // The movement date is the U segment's payment date, replaced by
                                // today when blank or zero. It is not reformatted.
                                strDataMovimento = TextoHelper.Substring(strLinha, 137, 2) + @"/" + TextoHelper.Substring(strLinha, 139, 2) + @"/" + TextoHelper.Substring(strLinha, 141, 4);
                                if (strDataMovimento == "00/00/0000" || strDataMovimento == "  /  /    ")
                                    strDataMovimento = DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            DadosRetorno.TipoRetorno = this.RetornaTipoRetornoLayout240(ConversorHelper.Int(TextoHelper.Substring(strLinha, 15, 2)));
                            DadosRetorno.DataCredito = ConversorHelper.Date(strDataMovimento);
                            // Uses DataPagamento, which was set to null above unless the U code is
                            // 06 or 09.
                            DadosRetorno.DataPagamentoBoleto = ConversorHelper.Date(DadosRetorno.DataPagamento);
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
        /// the T segment's 198/15 value plus the U segment's 107/15 value, both in cents.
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
            // Holds the nosso números at 45/12 of T segments whose code is in
            // Arquivos.CodigosMovimentoBaixa(). It is filled in the first pass and consulted in
            // the second.
            List<string> lstTitulosChequeCompensado = new List<string>();
            // Stays true while the current title is excluded. This skips its U amount and any
            // emission until the next T segment.
            bool strProximoTituloCorreto = false;

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                // The first pass reads the whole file only to fill the exclusion list, so the
                // second pass knows about every such title before it starts.
                while (sr.BaseStream.CanRead)
                {
                    strLinha = sr.ReadLine();
                    if (strLinha == null)
                        break;

                    if (TextoHelper.Substring(strLinha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(strLinha, 15, 2)))
                    {
                        //titulos que dao baixa
                        strNossoNumero = TextoHelper.Substring(strLinha, 45, 12).Trim();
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

                    // A header line (character at 7 is 0) sets the fallback date for every later
                    // tariff. A zero or blank date clears it.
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
                        strNossoNumero = TextoHelper.Substring(strLinha, 45, 12).Trim(); // nosso numero
                        // An excluded title is still processed when this line's code is 28.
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

                                // Fallbacks run in order: the U segment's date, then the header
                                // date, then today.
                                if (strDataTarifa == "")
                                    strDataTarifa = strDataMovimento;

                                if (strDataTarifa == "")
                                    strDataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                                // The amounts are summed before scaling: 150 from T plus 250 from
                                // U gives 400, which is emitted as 4.00.
                                decTarifa += ConversorHelper.Decimal(TextoHelper.Substring(strLinha, 107, 15));
                            }
                        }

                        // Every non-T line reaches this check. The first one after a T with a
                        // nonzero total emits the entry, and excluded titles emit nothing.
                        if (decTarifa == 0 | strProximoTituloCorreto)
                            continue;

                        decTarifa = decTarifa / 100;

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
                        // Resetting the total stops the next non-T line from emitting the same
                        // tariff again.
                        decTarifa = 0;
                    }
                }
            }

            return lstRetorno;
        }

        /// <summary>
        /// Describes codes 6 and 15 only. Code 17, though settled above, and every other code
        /// return an empty string.
        /// </summary>
        private string RetornaTipoRetornoLayout400(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação Normal";
                case 15:
                    return "Liquidação em Cartório";   //É o pagamento do boleto em cartório por negociação diretamente entre Sacado e Cedente.
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Maps 6 and 9, the same codes that keep DataPagamento in a U segment. Anything else
        /// returns an empty string.
        /// </summary>
        private string RetornaTipoRetornoLayout240(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação";
                case 9:
                    return "Baixa";
                default:
                    return string.Empty;
            }
        }

        #endregion
    }
}
