using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    /// <summary>
    /// Reads a bank return file from FiltrosParamentros.DiretorioArquivo and turns its lines into
    /// MV_Titulos records, handling both 400-character CNAB 400 detail lines and CNAB 240 T/U
    /// segment pairs in the same parser.
    /// </summary>
    public class Itau : BancosBase
    {
        /// <summary>
        /// Returns the title records from the boleto reader followed by the fee-only records
        /// (Tarifa = true) from the fee reader; between them the file is opened three times.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> retornoBoleto = new List<MV_Titulos>();

            retornoBoleto.AddRange(CarregarRetornoBoleto());
            retornoBoleto.AddRange(CarregarRetornoTarifa());

            return retornoBoleto;
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> retornoBoleto = new List<MV_Titulos>();
            MV_Titulos titulo = new MV_Titulos();
            string linha = String.Empty;
            decimal valorTarifa = 0;
            decimal valorTarifaLayout240 = 0;
            decimal valorPago = 0;
            decimal valorTitulo = 0;
            DateTime? dataCredito = null;
            string dataTarifa = String.Empty;
            DateTime? dataPagBoleto = null;

            // Liquidation codes for each layout come from the configured filter, with two lists
            // each holding "06" and "08" also passed in; only records whose occurrence code is in
            // these sets get Baixa and the payment and credit fields below.
            var ocoLiq = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string> { "06", "08" }, new List<string> { "06", "08" });

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // The loop really ends on the null that ReadLine returns at end of file.
                while (sr.BaseStream.CanRead)
                {
                    linha = sr.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }

                    //CNAB 400
                    if (linha.Length == 400)
                    {
                        // Line length alone selects the CNAB 400 path, and only detail records
                        // (record type 1 in the first character) produce titles; header and
                        // trailer lines are dropped.
                        if (TextoHelper.Substring(linha, 0, 1).Int() != 1) continue;
                        titulo = new MV_Titulos();
                        titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 108, 2);
                        titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 377, 2);
                        titulo.Layout = Layout.CNAB_400;
                        titulo.Numero = TextoHelper.Substring(linha, 116, 10).Trim();
                        titulo.NossoNumero = TextoHelper.Substring(linha, 82, 12).Trim();
                        // Amounts have no decimal point, so each field is divided by 100; for
                        // example "0000000012345" becomes 123.45.
                        titulo.Valor = TextoHelper.Substring(linha, 152, 13).Decimal() / 100;
                        titulo.DataVencimento = (TextoHelper.Substring(linha, 146, 2) + "/" + TextoHelper.Substring(linha, 148, 2) + "/" + TextoHelper.Substring(linha, 150, 2)).Date();
                        // The received value adds the field at offset 175, the same one later
                        // stored as the fee, onto the paid amount at 253, so a payment of 100.00
                        // with a fee of 2.50 yields 102.50.
                        titulo.ValorRecebido = (TextoHelper.Substring(linha, 253, 13).Decimal() / 100) + (TextoHelper.Substring(linha, 175, 13).Decimal() / 100);
                        titulo.Juros = (TextoHelper.Substring(linha, 266, 13).Decimal() / 100);
                        titulo.Multa = (TextoHelper.Substring(linha, 279, 13).Decimal() / 100);
                        titulo.Desconto = (TextoHelper.Substring(linha, 240, 13).Decimal() / 100);
                        titulo.DataPagamento = (TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2)).Date();
                        titulo.DataOcorrencia = titulo.DataPagamento;
                        // The payment date is kept only for occurrence codes 06 and 08, while
                        // DataOcorrencia keeps the parsed date for every code.
                        if (TextoHelper.Substring(linha, 108, 2) != "06" && TextoHelper.Substring(linha, 108, 2) != "08") titulo.DataPagamento = null;
                        // For code 28 the combined received value is moved into Valor and the
                        // received value is cleared.
                        if (TextoHelper.Substring(linha, 108, 2) == "28")
                        {
                            titulo.Valor = titulo.ValorRecebido;
                            titulo.ValorRecebido = 0;
                        }
                        valorTarifa = TextoHelper.Substring(linha, 175, 13).Decimal() / 100;
                        titulo.ValorTarifa = valorTarifa;
                        // The title is added before the liquidation check, so records with other
                        // codes are still returned, just without Baixa, TipoRetorno or the payment
                        // and credit fields set below.
                        retornoBoleto.Add(titulo);

                        if (!ocoLiq.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2))) continue;

                        valorTitulo = TextoHelper.Substring(linha, 152, 13).Decimal() / 100;

                        // The raw field is tested before scaling so a zero payment stays zero
                        // instead of picking up the fee.
                        valorPago = TextoHelper.Substring(linha, 253, 13).Decimal();
                        if (valorPago > 0) valorPago = (valorPago / 100) + (TextoHelper.Substring(linha, 175, 13).Decimal() / 100);

                        dataPagBoleto = (TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2)).Date();
                        // A payment date that parses to DateTime.MinValue falls back to the
                        // current time.
                        if (dataPagBoleto == DateTime.MinValue) dataPagBoleto = DateTime.Now;

                        // The fee date is built from three two-character fields; if parsing yields
                        // DateTime.MinValue or throws, today's date is used, and a valid date is
                        // rewritten as dd/MM/yyyy so it parses again below.
                        dataTarifa = TextoHelper.Substring(linha, 295, 2) + "/" + TextoHelper.Substring(linha, 297, 2) + "/" + TextoHelper.Substring(linha, 299, 2);
                        if (dataTarifa == "00/00/0000")
                        {
                            dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");
                        }
                        try
                        {
                            DateTime dtTarifa = dataTarifa.Date();
                            if (dtTarifa == DateTime.MinValue)
                            {
                                dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");
                            }
                            else
                            {
                                dataTarifa = dtTarifa.ToString("dd/MM/yyyy");
                            }
                        }
                        catch (Exception)
                        {
                            dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");
                        }

                        titulo.TipoRetorno = RetornaTipoRetornoLayout400(TextoHelper.Substring(linha, 108, 2).Int());
                        // The credit date comes from the fee date, not from the payment date.
                        titulo.DataCredito = dataTarifa.Date();
                        titulo.DataPagamentoBoleto = dataPagBoleto;

                        // TipoDataLancamentoTarifa 2 selects the fee date for DataTarifa; any
                        // other setting uses the payment date.
                        if (FiltrosParamentros.TipoDataLancamentoTarifa == 2 && !string.IsNullOrWhiteSpace(dataTarifa)) titulo.DataTarifa = dataTarifa.Date();
                        else titulo.DataTarifa = dataPagBoleto;

                        titulo.ValorTitulo = valorTitulo;
                        titulo.ValorPago = valorPago;

                        titulo.Baixa = true;
                        continue;
                    }
                    //CNAB 400

                    //CNAB 240
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        // CNAB 240 details arrive as a T segment then a U segment: T creates the
                        // title and U completes it and adds it to the list, so a U without a
                        // preceding T writes into whatever titulo was current.
                        titulo = new MV_Titulos();
                        titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2);
                        titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2);
                        titulo.Layout = Layout.CNAB_240;
                        titulo.Numero = TextoHelper.Substring(linha, 58, 15).Trim();
                        titulo.NossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        titulo.Valor = TextoHelper.Substring(linha, 81, 15).Decimal() / 100;
                        titulo.DataVencimento = (TextoHelper.Substring(linha, 73, 2) + "/" + TextoHelper.Substring(linha, 75, 2) + "/" + TextoHelper.Substring(linha, 77, 4)).Date();
                        // When EmpresaAtiva is 132 the fee stored on the title is zero, but the
                        // liquidation step below still reads the T fee into valorTarifaLayout240.
                        if (FiltrosParamentros.EmpresaAtiva == 132) valorTarifa = 0;
                        else valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;
                    }

                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        titulo.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                        titulo.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                        titulo.Multa = 0;
                        titulo.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;
                        titulo.DataPagamento = (TextoHelper.Substring(linha, 137, 2) + "/" + TextoHelper.Substring(linha, 139, 2) + "/" + TextoHelper.Substring(linha, 141, 4)).Date();
                        titulo.DataOcorrencia = titulo.DataPagamento;
                        // Here the payment date is kept for codes 06 and 17, a different pair from
                        // the 400 layout.
                        if (TextoHelper.Substring(linha, 15, 2) != "06" && TextoHelper.Substring(linha, 15, 2) != "17") titulo.DataPagamento = null;
                        titulo.ValorTarifa = valorTarifa;
                        retornoBoleto.Add(titulo);
                    }

                    // Lines that are neither T nor U segments, such as headers and trailers, stop
                    // here.
                    if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U") continue;

                    // Each segment is checked against the 240 liquidation codes using its own code
                    // at offset 15.
                    if (!ocoLiq.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2))) continue;

                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        // The T fee is remembered and added to ValorPago when the U segment is
                        // processed; it keeps its value until the next liquidating T segment.
                        valorTarifaLayout240 = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;
                    }
                    else
                    {
                        if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            valorPago = TextoHelper.Substring(linha, 77, 15).Decimal();
                            if (valorPago > 0) valorPago = valorPago / 100;

                            dataCredito = (TextoHelper.Substring(linha, 145, 2) + "/" + TextoHelper.Substring(linha, 147, 2) + "/" + TextoHelper.Substring(linha, 149, 4)).Date();
                            // A credit date that parses to DateTime.MinValue becomes the current
                            // time, and an unparsed payment date then falls back to that credit
                            // date.
                            if (dataCredito == DateTime.MinValue) dataCredito = DateTime.Now;

                            dataPagBoleto = (TextoHelper.Substring(linha, 137, 2) + "/" + TextoHelper.Substring(linha, 139, 2) + "/" + TextoHelper.Substring(linha, 141, 4)).Date();
                            if (dataPagBoleto == DateTime.MinValue) dataPagBoleto = dataCredito;
                        }

                        titulo.TipoRetorno = RetornaTipoRetornoLayout240(TextoHelper.Substring(linha, 15, 2).Int());
                        titulo.DataCredito = dataCredito.Date();
                        titulo.DataPagamentoBoleto = dataPagBoleto.Date();

                        // dataTarifa is only assigned on the CNAB 400 path, so in a file with only
                        // 240 lines it stays empty and DataTarifa takes the credit date.
                        if (FiltrosParamentros.TipoDataLancamentoTarifa == 2 && !string.IsNullOrWhiteSpace(dataTarifa)) titulo.DataTarifa = dataTarifa.Date();
                        else titulo.DataTarifa = dataCredito.Date();

                        // ValorPago includes the T fee, e.g. 98.00 paid plus a 2.00 fee gives
                        // 100.00.
                        titulo.ValorPago = valorPago + valorTarifaLayout240;

                        titulo.Baixa = true;
                    }
                }
                //CNAB 240
            }
            return retornoBoleto;
        }

        /// <summary>
        /// Builds fee-only records in two passes: the first collects the NossoNumero of every T
        /// segment whose code is in Arquivos.CodigosMovimentoBaixa, the second sums the fees of the
        /// other titles.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> tarifas = new List<MV_Titulos>();
            string linha = string.Empty;
            string nossoNumero = string.Empty;
            string numero = string.Empty;
            string data = string.Empty;
            string dataArquivo = string.Empty;
            string cod = string.Empty;
            decimal valorTarifa = 0;
            string dataTarifa = string.Empty;
            List<string> lstTitLiquidados = new List<string>();
            bool tituloBaixaSemPagamento = false;

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linha = sr.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }
                    // A baixa T segment anywhere in the file marks its NossoNumero, so the second
                    // pass skips every T segment with that number unless its code is 28.
                    if (TextoHelper.Substring(linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        lstTitLiquidados.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                }
            }
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linha = sr.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }

                    // A "0" at offset 7 identifies the file header, whose date becomes the
                    // fallback fee date; zeros or blanks clear it.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")
                    {
                        data = TextoHelper.Substring(linha, 143, 2) + "/" + TextoHelper.Substring(linha, 145, 2) + "/" + TextoHelper.Substring(linha, 147, 4);
                        if (data != "00/00/0000" && data != "  /  /    ") dataArquivo = data;
                        else dataArquivo = string.Empty;
                    }

                    cod = TextoHelper.Substring(linha, 15, 2);

                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();

                        // For unmarked titles, or code 28, the T fee replaces valorTarifa in raw
                        // cents; marked titles set the flag that suppresses their U segment and
                        // record.
                        if (!lstTitLiquidados.Contains(nossoNumero) || cod == "28")
                        {
                            numero = TextoHelper.Substring(linha, 58, 15).Trim();
                            valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal();
                            tituloBaixaSemPagamento = false;
                        }
                        else
                        {
                            tituloBaixaSemPagamento = true;
                        }

                        // Nothing is emitted on a T line; the record is produced on the following
                        // U line.
                        continue;
                    }

                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        if (!tituloBaixaSemPagamento)
                        {
                            // The fee date is the U payment date, falling back to the header date
                            // and then to today.
                            data = TextoHelper.Substring(linha, 137, 2) + "/" + TextoHelper.Substring(linha, 139, 2) + "/" + TextoHelper.Substring(linha, 141, 4);
                            if (data != "00/00/0000" && data != "  /  /    ") dataTarifa = data;
                            else dataTarifa = string.Empty;
                            if (dataTarifa == "") dataTarifa = dataArquivo;
                            if (dataTarifa == "") dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");
                            // The U field at offset 107 is added to the T fee before scaling, so
                            // 250 from T plus 100 from U gives a fee of 3.50.
                            valorTarifa += TextoHelper.Substring(linha, 107, 15).Decimal();
                        }
                    }

                    // Lines with no accumulated fee, such as headers and trailers after a reset,
                    // produce no record.
                    if (valorTarifa == 0 || tituloBaixaSemPagamento) continue;

                    valorTarifa /= 100;

                    tarifas.Add(new MV_Titulos()
                    {
                        Tarifa = true,
                        Numero = numero,
                        NossoNumero = nossoNumero,
                        ValorTarifa = valorTarifa,
                        DataTarifa = dataTarifa.Date()
                    });

                    // Resetting after each record keeps a fee from being counted again on later
                    // lines.
                    nossoNumero = String.Empty;
                    numero = string.Empty;
                    valorTarifa = 0;
                }
            }
            return tarifas;
        }

        /// <summary>
        /// Maps CNAB 400 occurrence codes 6 and 8 to their liquidation labels; any other code
        /// returns an empty string.
        /// </summary>
        private string RetornaTipoRetornoLayout400(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação Normal";
                case 8:
                    return "Liquidação em Cartório";
                default:
                    break;
            }
            return String.Empty;
        }

        /// <summary>
        /// Same mapping for CNAB 240, where code 8 gets a different label from the 400 layout;
        /// other codes return an empty string.
        /// </summary>
        private string RetornaTipoRetornoLayout240(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação";
                case 8:
                    return "Baixa em Cartório";
                default:
                    break;
            }
            return String.Empty;
        }
    }
}
