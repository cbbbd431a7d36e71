/*
 * Reads a bank return file from FiltrosParamentros.DiretorioArquivo and turns its lines into
 * MV_Titulos records, plus separate tariff records. Carregar joins the title list from
 * CarregarRetornoBoleto with the tariff list from CarregarRetornoTarifa. Each of these opens the
 * file again, so the file is read three times and must not change between passes. Lines exactly
 * 400 characters long are parsed as CNAB 400. Other lines are read as CNAB 240, where a T segment
 * opens a title and the next U segment completes it. Money fields carry no decimal point and are
 * divided by 100.
 */
using System;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    /// <summary>
    /// Bank-specific parser built on BancosBase, whose FiltrosParamentros supplies the file path,
    /// the configured liquidation codes and the active company code.
    /// </summary>
    public class Sicredi : BancosBase
    {

        /// <summary>
        /// Title records come first and tariff records follow. The two lists are built
        /// independently, so the same NossoNumero can appear in both.
        /// </summary>
        public override System.Collections.Generic.List<MV_Titulos> Carregar()
        {
            System.Collections.Generic.List<MV_Titulos> lista = new System.Collections.Generic.List<MV_Titulos>();
            lista.AddRange(CarregarRetornoBoleto());
            lista.AddRange(CarregarRetornoTarifa());
            return lista;
        }

        /// <summary>
        /// Makes one record per accepted CNAB 400 line, or one per CNAB 240 U segment. Liquidation
        /// lines also get payment date, credit date, paid value and Baixa.
        /// </summary>
        private System.Collections.Generic.List<MV_Titulos> CarregarRetornoBoleto()
        {
            System.Collections.Generic.List<MV_Titulos> lista = new System.Collections.Generic.List<MV_Titulos>();
            // Declared outside the loop because in CNAB 240 the T line fills this object and the
            // later U line finishes it and adds it to the list.
            MV_Titulos titulo = new MV_Titulos();
            string linha = string.Empty;
            // Holds the tariff read from a T segment until the matching U segment stores it on the
            // same title.
            decimal valorTarifaLC = 0.0M;
            decimal valorPagoLC = 0.0M;
            string dataPagamentoLC = string.Empty;
            DateTime? dataPagamentoLC2 = null;
            string dataCreditoLC = string.Empty;
            // The code lists checked later, CodigosLiquidacao400 and CodigosLiquidacao240, come
            // from this call, built from the configured codes and the two default lists passed
            // here.
            MV_CodigosLiquidacao liquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new System.Collections.Generic.List<string>() { "06" }, new System.Collections.Generic.List<string>() { "06", "15", "28" });
            using (System.IO.StreamReader reader = new System.IO.StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // The loop actually ends when ReadLine returns null at end of file.
                while (reader.BaseStream.CanRead)
                {
                    linha = reader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }
                    /*
                    * LAYOUT 400
                    */
                    if (linha.Length == 400)
                    {
                        // Only 400-character lines with A or C at offset 13 become titles. Every
                        // other 400-character line is skipped here and never reaches the 240
                        // branch.
                        if (TextoHelper.Substring(linha, 13, 1) != "A" && TextoHelper.Substring(linha, 13, 1) != "C")
                        {
                            continue;
                        }
                        titulo = new MV_Titulos();
                        titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 108, 2);
                        titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 318, 2);
                        titulo.Layout = Layout.CNAB_400;
                        titulo.Numero = TextoHelper.Substring(linha, 116, 10).Trim();
                        titulo.NossoNumero = TextoHelper.Substring(linha, 47, 15).Trim();
                        // The amount has two implied decimals, so a field of 0000000012345 becomes
                        // 123.45.
                        titulo.Valor = TextoHelper.Substring(linha, 152, 13).Decimal() / 100;
                        // Builds a dd/MM/yy string from offsets 146, 148 and 150 and converts it
                        // with Date().
                        titulo.DataVencimento = $"{TextoHelper.Substring(linha, 146, 2)}/{TextoHelper.Substring(linha, 148, 2)}/{TextoHelper.Substring(linha, 150, 2)}".Date();
                        titulo.ValorRecebido = TextoHelper.Substring(linha, 253, 13).Decimal() / 100;
                        titulo.Juros = TextoHelper.Substring(linha, 266, 13).Decimal() / 100;
                        titulo.Multa = TextoHelper.Substring(linha, 279, 13).Decimal() / 100;
                        titulo.Desconto = TextoHelper.Substring(linha, 240, 13).Decimal() / 100;
                        titulo.DataPagamento = $"{TextoHelper.Substring(linha, 110, 2)}/{TextoHelper.Substring(linha, 112, 2)}/{TextoHelper.Substring(linha, 114, 2)}".Date();
                        titulo.DataOcorrencia = titulo.DataPagamento;

                        // The payment date is kept only for occurrence codes 06 and 15. For any
                        // other code it is cleared, but DataOcorrencia keeps the date copied
                        // above.
                        if (TextoHelper.Substring(linha, 108, 2) != "06" && TextoHelper.Substring(linha, 108, 2) != "15")
                        {
                            titulo.DataPagamento = null;
                        }
                        // For code 28 the amount at offset 253 is moved into Valor, and
                        // ValorRecebido is set to zero.
                        if (TextoHelper.Substring(linha, 108, 2) == "28")
                        {
                            titulo.Valor = titulo.ValorRecebido;
                            titulo.ValorRecebido = 0;
                        }

                        // The record is added before the liquidation filters, so every A or C line
                        // is returned. The steps below change this same object, which is already
                        // in the list.
                        lista.Add(titulo);
                        // Lines whose code is not in the CNAB 400 liquidation list stay as plain
                        // titles without payment data.
                        if (!liquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2)))
                        {
                            continue;
                        }
                        /*
                        * Somente registros de detalhe
                        */
                        if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                        {
                            // A record type other than 1 at offset 0 gets no liquidation data.
                            continue;
                        }
                        /*
                        * 06-Liquidação Normal
                        * 15-Liquidação em Cartório
                        */
                        if (TextoHelper.Substring(linha, 108, 2) != "06" && TextoHelper.Substring(linha, 108, 2) != "15")
                        {
                            continue;
                        }

                        #region LIQUIDAÇÃO

                        if (TextoHelper.Substring(linha, 108, 2) == "06" || TextoHelper.Substring(linha, 108, 2) == "15")
                        {
                            // The paid value is the same field used for ValorRecebido, scaled by
                            // 100 only when it is positive.
                            valorPagoLC = TextoHelper.Substring(linha, 253, 13).Decimal();

                            if (valorPagoLC > 0)
                                valorPagoLC = valorPagoLC / 100;

                            // The occurrence date is turned back into dd/MM/yyyy so it has a
                            // four-digit year, like the payment date built below.
                            dataCreditoLC = $"{TextoHelper.Substring(linha, 110, 2)}/{TextoHelper.Substring(linha, 112, 2)}/{TextoHelper.Substring(linha, 114, 2)}".Date().ToString("dd/MM/yyyy");

                            // With motive PX the occurrence date (two-digit year) is used.
                            // Otherwise the eight digits at offsets 328 to 335 are read as year,
                            // month and day, and rebuilt as day/month/year.
                            if (TextoHelper.Substring(linha, 318, 2) == "PX")
                                dataPagamentoLC = TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2);
                            else
                                dataPagamentoLC = TextoHelper.Substring(linha, 334, 2) + "/" + TextoHelper.Substring(linha, 332, 2) + "/" + TextoHelper.Substring(linha, 328, 4);

                            // For these three active company codes, the payment date is replaced
                            // by the occurrence-based date from above.
                            if (FiltrosParamentros.EmpresaAtiva == 1830 ||
                                FiltrosParamentros.EmpresaAtiva == 2070 ||
                                FiltrosParamentros.EmpresaAtiva == 1406)
                                dataPagamentoLC = dataCreditoLC;

                            // An all-zero date is replaced by today's date before parsing.
                            if (dataPagamentoLC == "00/00/0000")
                            {
                                dataPagamentoLC = DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            // Converts the text to a date and back, so the stored string is always
                            // dd/MM/yyyy. It falls back to today if Date() returns
                            // DateTime.MinValue or throws.
                            try
                            {
                                DateTime dtPagamento = dataPagamentoLC.Date();
                                if (dtPagamento == DateTime.MinValue)
                                {
                                    dataPagamentoLC = DateTime.Now.ToString("dd/MM/yyyy");
                                }
                                else
                                {
                                    dataPagamentoLC = dtPagamento.ToString("dd/MM/yyyy");
                                }
                            }
                            catch (Exception)
                            {
                                dataPagamentoLC = DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            // Only 6 and 15 reach this point, so the label is always one of the
                            // two liquidation texts.
                            titulo.TipoRetorno = RetornaTipoRetornoLayout400(TextoHelper.Substring(linha, 108, 2).Int());
                            // DataCredito and DataTarifa take the normalized payment date.
                            // DataPagamentoBoleto takes the occurrence date.
                            titulo.DataCredito = dataPagamentoLC.Date();
                            titulo.DataPagamentoBoleto = dataCreditoLC.Date();
                            titulo.DataTarifa = dataPagamentoLC.Date();
                            titulo.ValorPago = valorPagoLC;
                            titulo.Baixa = true;
                        }

                        #endregion

                        // Skips the CNAB 240 parsing below for every 400-character line.
                        continue;
                    }

                    /*
                   * LAYOUT 240
                   */
                    if (TextoHelper.Substring(linha, 13, 1) == "T")//SEGMENTO T:
                    {
                        // A T segment always starts a new title. Amounts and due date come from
                        // this line, and the due date has a four-digit year.
                        titulo = new MV_Titulos();
                        titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2);
                        titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2);
                        titulo.Layout = Layout.CNAB_240;
                        titulo.Numero = TextoHelper.Substring(linha, 58, 15).Trim();
                        titulo.NossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        titulo.Cliente = TextoHelper.Substring(linha, 148, 40).Trim();
                        titulo.Valor = TextoHelper.Substring(linha, 81, 15).Decimal() / 100;
                        titulo.DataVencimento = $"{TextoHelper.Substring(linha, 73, 2)}/{TextoHelper.Substring(linha, 75, 2)}/{TextoHelper.Substring(linha, 77, 4)}".Date();
                        // The tariff is read here but is only assigned to the title when its U
                        // segment arrives.
                        valorTarifaLC = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;//198 - 15
                    }


                    if (TextoHelper.Substring(linha, 13, 1) == "U")//SEGMENTO U:
                    {
                        // The U segment adds received value, interest, discount and the two dates
                        // to the title opened by the last T line. Multa is always zero in this
                        // layout.
                        titulo.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                        titulo.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                        titulo.Multa = 0;
                        titulo.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;
                        titulo.DataPagamento = $"{TextoHelper.Substring(linha, 145, 2)}/{TextoHelper.Substring(linha, 147, 2)}/{TextoHelper.Substring(linha, 149, 4)}".Date();
                        titulo.DataOcorrencia = $"{TextoHelper.Substring(linha, 137, 2)}/{TextoHelper.Substring(linha, 139, 2)}/{TextoHelper.Substring(linha, 141, 4)}".Date();

                        // The payment date is kept only for codes 06 and 09, the two codes
                        // RetornaTipoRetornoLayout240 labels.
                        if (TextoHelper.Substring(linha, 15, 2) != "06" && TextoHelper.Substring(linha, 15, 2) != "09")
                        {
                            titulo.DataPagamento = null;
                        }

                        titulo.ValorTarifa = valorTarifaLC;
                        // CNAB 240 titles enter the list only here, so a T segment with no U
                        // segment after it is never returned.
                        lista.Add(titulo);
                    }

                    // Only T and U lines go on. Of those, only U lines with a code in the CNAB 240
                    // liquidation list reach the liquidation block.
                    if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U")
                    {
                        continue;
                    }
                    if (!liquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        continue;
                    }
                    /*
                    * Pois a Baixa e Liquidação mas precisam do segmento U, contendo essas informações
                    */
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        // A T line has no payment values, so liquidation waits for the U segment.
                        continue;
                    }

                    #region LIQUIDAÇÃO

                    /*
                    * Caso seja os valores e a data da ocorrência seja segmento U:
                    */
                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        // The paid value comes from the same field as ValorRecebido.
                        valorPagoLC = TextoHelper.Substring(linha, 77, 15).Decimal();

                        if (valorPagoLC > 0)
                            valorPagoLC = valorPagoLC / 100;

                        // The credit date is kept as text so blank or zeroed fields can be checked
                        // before conversion.
                        dataCreditoLC = $"{TextoHelper.Substring(linha, 145, 2)}/{TextoHelper.Substring(linha, 147, 2)}/{TextoHelper.Substring(linha, 149, 4)}";
                        dataPagamentoLC2 = $"{TextoHelper.Substring(linha, 137, 2)}/{TextoHelper.Substring(linha, 139, 2)}/{TextoHelper.Substring(linha, 141, 4)}".Date();

                        // A blank or zeroed credit date takes the occurrence date when that date
                        // is valid, using ToString() in the current culture. Otherwise it takes
                        // today's date.
                        if (dataCreditoLC == "00/00/0000" || dataCreditoLC == "  /  /    ")
                        {
                            if (dataPagamentoLC2 != null && dataPagamentoLC2 != DateTime.MinValue)
                            {
                                dataCreditoLC = dataPagamentoLC2.ToString();
                            }
                            else if (dataCreditoLC == "00/00/0000" || dataCreditoLC == "  /  /    ")
                            {
                                dataCreditoLC = DateTime.Now.ToString("dd/MM/yyyy");
                            }
                        }

                        // If the occurrence date could not be parsed, it takes the credit date
                        // instead.
                        if (dataPagamentoLC2 == DateTime.MinValue)
                            dataPagamentoLC2 = dataCreditoLC.Date();
                    }


                    // These assignments update the title that was already added to the list when
                    // this U line was read.
                    titulo.TipoRetorno = RetornaTipoRetornoLayout240(TextoHelper.Substring(linha, 15, 2).Int());
                    titulo.DataCredito = dataCreditoLC.Date();
                    titulo.DataPagamentoBoleto = dataPagamentoLC2;
                    titulo.DataTarifa = dataPagamentoLC2;
                    titulo.ValorPago = valorPagoLC;
                    titulo.Baixa = true;

                    #endregion

                }
            }
            return lista;
        }

        /// <summary>
        /// Builds tariff-only records, one per title. The tariff from the T segment and the amount
        /// at offset 107 of its U segment are added together, and titles whose NossoNumero had a
        /// baixa movement are left out.
        /// </summary>
        private System.Collections.Generic.List<MV_Titulos> CarregarRetornoTarifa()
        {
            System.Collections.Generic.List<MV_Titulos> lista = new System.Collections.Generic.List<MV_Titulos>();
            string linha = string.Empty;
            string nossoNumero = string.Empty;
            string numero = string.Empty;
            string dataCredito = string.Empty;
            string dataTarifa = string.Empty;
            string ocorrenciaRetorno = string.Empty;
            decimal valorTarifa = 0;
            string data = string.Empty;
            // Holds the NossoNumero values found in the first pass, so the second pass can tell
            // which titles to leave out.
            System.Collections.Generic.List<string> titulosBaixa = new System.Collections.Generic.List<string>();
            // Set by each T line and read by the lines after it. When true, U lines are ignored
            // until the next T line.
            bool achou = false;
            /*
            * PEGANDO OS NOSSONUMEROS QUE REALMENTES TEM BAIXA, CODIGO DE MOVIMENTO = (funcao - CodigosMovimentoBaixa)
            */
            #region NOSSO NUMERO COM BAIXA

            using (System.IO.StreamReader reader = new System.IO.StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (reader.BaseStream.CanRead)
                {
                    linha = reader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }

                    // Collects the NossoNumero of every T segment whose movement code is in
                    // CodigosMovimentoBaixa.
                    if (TextoHelper.Substring(linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        titulosBaixa.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                }
            }

            #endregion

            // The second pass works out the tariffs. It needs the complete titulosBaixa list,
            // which is why the file is read twice here.
            using (System.IO.StreamReader reader = new System.IO.StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (reader.BaseStream.CanRead)
                {
                    linha = reader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }

                    // The line with 0 at offset 7 supplies the movement date, used below as the
                    // fallback credit date. A zero or blank date clears it.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")//DATA DO MOVIMENTO
                    {
                        data = $"{TextoHelper.Substring(linha, 143, 2)}/{TextoHelper.Substring(linha, 145, 2)}/{TextoHelper.Substring(linha, 147, 4)}";
                        if (data != "00/00/0000" && data != "  /  /    ")
                            dataTarifa = data;
                        else
                            dataTarifa = string.Empty;
                    }


                    // Read from every line, but used only on T lines.
                    ocorrenciaRetorno = TextoHelper.Substring(linha, 15, 2);
                    /*
                    * Segmento T
                    * */
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();

                        // Titles without a baixa are kept, and code 28 is kept even when the title
                        // is in titulosBaixa.
                        if (!titulosBaixa.Contains(nossoNumero) || ocorrenciaRetorno == "28")
                        {
                            numero = TextoHelper.Substring(linha, 58, 15).Trim();
                            // The raw tariff is kept unscaled, so the U amount can be added before
                            // dividing once by 100.
                            valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal();
                            achou = false;
                        }
                        else
                        {
                            // Marks the title to be skipped, so its U line adds nothing and no
                            // record is made.
                            achou = true;//BAIXAR
                        }

                        continue;
                    }
                    /*
                    * Segmento U
                    */
                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        // Only a kept title takes its date and extra amount from the U segment.
                        if (!achou)
                        {
                            data = $"{TextoHelper.Substring(linha, 137, 2)}/{TextoHelper.Substring(linha, 139, 2)}/{TextoHelper.Substring(linha, 141, 4)}";
                            if (data == "00/00/0000" || data == "  /  /    ")
                                dataCredito = string.Empty;
                            else
                                dataCredito = data;

                            // The date falls back from the U occurrence date, to the movement date
                            // from the 0 line, to today.
                            if (dataCredito == "")
                                dataCredito = dataTarifa;

                            if (dataCredito == "")
                                dataCredito = DateTime.Now.ToString("dd/MM/yyyy");

                            // For example, 000000000000150 from T plus 000000000000050 from U sums
                            // to 200, which becomes 2.00 below.
                            valorTarifa += TextoHelper.Substring(linha, 107, 15).Decimal();
                        }
                    }

                   /*
                    * CASO NÃO É PAGAMENTO = 0
                    * CASO O NOSSONUMERO TENHA BAIXA = true
                    */
                    if (valorTarifa == 0 || achou)
                    {
                        continue;
                    }
                    

                    // Reached only with a nonzero total for a kept title. A total of zero means no
                    // tariff record.
                    valorTarifa = valorTarifa / 100;
                    lista.Add(new MV_Titulos()
                    {
                        Tarifa = true,
                        Numero = numero,
                        NossoNumero = nossoNumero,
                        ValorTarifa = valorTarifa,
                        DataTarifa = dataCredito.Date()
                    });

                    // Resetting here stops one title's tariff from adding into the next title's
                    // total.
                    nossoNumero = string.Empty;
                    numero = string.Empty;
                    valorTarifa = 0;
                }
            }
            return lista;
        }

        /// <summary>
        /// Gives the label for CNAB 400 occurrence codes. Any code other than 6 or 15 gets an empty
        /// string.
        /// </summary>
        private string RetornaTipoRetornoLayout400(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação";

                case 15:
                    return "Liquidação em cartório";

                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Gives the label for CNAB 240 occurrence codes. Any code other than 6 or 9 gets an empty
        /// string.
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
    }
}
