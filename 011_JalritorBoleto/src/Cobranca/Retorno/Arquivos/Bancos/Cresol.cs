/*
 * Turns a CNAB 240 return file into title records. Carregar first reads each T segment and the U
 * segment after it into one title with its amounts, dates and fee. For liquidation codes it also
 * sets the paid value and settlement dates. It then appends separate fee records from
 * CarregarRetornoTarifa. Both loaders open the file at FiltrosParamentros.DiretorioArquivo on
 * their own, so the file is read three times in all and the results assume it does not change in
 * between. Every amount field holds whole cents and is divided by 100.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using System;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Cresol : BancosBase
    {
        /// <summary>
        /// Title records come first in the returned list and fee records follow, each group in file
        /// order.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> registrosRetornoBoleto = new List<MV_Titulos>();
            registrosRetornoBoleto.AddRange(CarregarRetornoBoleto());
            registrosRetornoBoleto.AddRange(CarregarRetornoTarifa());
            return registrosRetornoBoleto;
        }

        /// <summary>
        /// A T line starts a new title, and the next U line completes it and adds it to the list.
        /// Values travel from one segment to the other through registroCNAB and tarifaTemporaria,
        /// so a T line with no U line after it is never added. Lines that are not exactly 240
        /// characters long are skipped.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> registros = new List<MV_Titulos>();
            MV_Titulos registroCNAB = new MV_Titulos();
            string linhaArquivo = string.Empty;
            // Fee read from the T segment and held until the matching U segment copies it into
            // ValorTarifa.
            decimal tarifaTemporaria = 0;
            decimal decValorPago = 0;
            string textoData = string.Empty;
            DateTime? DataPagamento = null;
            // Codes that mark a line as a liquidation. "06" is passed as the CNAB 240 list
            // argument together with the configured FiltrosParamentros.CodigosLiquidacao, and the
            // result's CodigosLiquidacao240 is matched against the movement code at offset 15 of
            // each line.
            Entidades.MV_CodigosLiquidacao paramRetorno = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string>() { "06" }, null);
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // The loop ends through the null check on ReadLine at end of file.
                while (sr.BaseStream.CanRead)
                {
                    linhaArquivo = sr.ReadLine();
                    if (linhaArquivo == null) { break; }

                    if (linhaArquivo.Length == 240)
                    {

                        // Segment letter at offset 13. Lines with any other letter still reach the
                        // liquidation check below, which skips them.
                        switch (TextoHelper.Substring(linhaArquivo, 13, 1))
                        {
                            case "T":
                                // A fresh instance per T line keeps the previous title's values
                                // out of this one.
                                registroCNAB = new MV_Titulos();
                                registroCNAB.OcorrenciaCodigoRetorno = TextoHelper.Substring(linhaArquivo, 15, 2);
                                registroCNAB.OcorrenciaCodigoMotivo = TextoHelper.Substring(linhaArquivo, 213, 2);
                                registroCNAB.Layout = Layout.CNAB_240;
                                registroCNAB.Numero = TextoHelper.Substring(linhaArquivo, 58, 15).Trim();
                                registroCNAB.NossoNumero = TextoHelper.Substring(linhaArquivo, 37, 20).Trim();
                                registroCNAB.Cliente = TextoHelper.Substring(linhaArquivo, 148, 40).Trim();
                                // Amounts are whole cents: a field of 000000000012345 is read as
                                // 12345 and divided by 100, giving 123.45.
                                registroCNAB.Valor = TextoHelper.Substring(linhaArquivo, 81, 15).Decimal() / 100;
                                // Every date in this loader is built the same way, as a dd/MM/yyyy
                                // string sliced from day, month and year digits, and then
                                // converted.
                                registroCNAB.DataVencimento = (TextoHelper.Substring(linhaArquivo, 73, 2) + "/" + TextoHelper.Substring(linhaArquivo, 75, 2) + "/" + TextoHelper.Substring(linhaArquivo, 77, 4)).Date();
                                tarifaTemporaria = TextoHelper.Substring(linhaArquivo, 198, 15).Decimal() / 100;
                                break;

                            case "U":
                                // Fills the title opened by the last T line. A U line that comes
                                // before any T line fills the empty instance created at the start
                                // of the method.
                                registroCNAB.ValorRecebido = TextoHelper.Substring(linhaArquivo, 77, 15).Decimal() / 100;
                                registroCNAB.Juros = TextoHelper.Substring(linhaArquivo, 17, 15).Decimal() / 100;
                                // No fine field is read from the file, so Multa is always zero
                                // here.
                                registroCNAB.Multa = 0;
                                registroCNAB.Desconto = TextoHelper.Substring(linhaArquivo, 32, 15).Decimal() / 100;
                                registroCNAB.DataPagamento = (TextoHelper.Substring(linhaArquivo, 145, 2) + "/" + TextoHelper.Substring(linhaArquivo, 147, 2) + "/" + TextoHelper.Substring(linhaArquivo, 149, 4)).Date();
                                registroCNAB.DataOcorrencia = (TextoHelper.Substring(linhaArquivo, 137, 2) + "/" + TextoHelper.Substring(linhaArquivo, 139, 2) + "/" + TextoHelper.Substring(linhaArquivo, 141, 4)).Date();
                                registroCNAB.ValorTarifa = tarifaTemporaria;
                                // Added before the liquidation step below runs on this same U line
                                // and sets ValorPago, the dates and Baixa on registroCNAB.
                                registros.Add(registroCNAB);
                                break;
                            default:
                                break;
                        }

                        // Carrega ValorPago caso exista no parâmetro Retorno
                        if (!paramRetorno.CodigosLiquidacao240.Contains(TextoHelper.Substring(linhaArquivo, 15, 2)))
                        {
                            // Não muda o valor para Entrada incluida ou Liquidação de título não registrado
                            continue;
                        }
                        else
                        {
                            // Only U lines go on. A T line with a liquidation code carries nothing
                            // extra and is skipped with continue, and so is any other segment.
                            switch (TextoHelper.Substring(linhaArquivo, 13, 1))
                            {
                                case "T":
                                    continue;
                                case "U":
                                    // Same cents rule as above; a zero field stays 0.
                                    decValorPago = TextoHelper.Substring(linhaArquivo, 77, 15).Decimal();
                                    if (decValorPago > 0) decValorPago /= 100;

                                    textoData = TextoHelper.Substring(linhaArquivo, 145, 2) + "/" + TextoHelper.Substring(linhaArquivo, 147, 2) + "/" + TextoHelper.Substring(linhaArquivo, 149, 4);
                                    // A credit date of zeros or blanks is replaced by today's
                                    // date, so textoData always holds a date string past this
                                    // point.
                                    if (textoData == "00/00/0000" || textoData == "  /  /    ") textoData = DateTime.Now.ToString("dd/MM/yyyy");
                                    // Occurrence date from offset 137; when it converts to
                                    // DateTime.MinValue, the credit date in textoData is used
                                    // instead.
                                    DataPagamento = (TextoHelper.Substring(linhaArquivo, 137, 2) + "/" + TextoHelper.Substring(linhaArquivo, 139, 2) + "/" + TextoHelper.Substring(linhaArquivo, 141, 4)).Date();
                                    if (DataPagamento == DateTime.MinValue) DataPagamento = textoData.Date();
                                    break;
                                default:
                                    continue;
                            }
                            // The code is used as an integer, so "06" becomes 6 and maps to
                            // "Liquidação"; codes that RetornaTipoRetorno does not list give an
                            // empty string.
                            registroCNAB.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(linhaArquivo, 15, 2).Int());
                            registroCNAB.DataCredito = textoData.Date();
                            registroCNAB.DataPagamentoBoleto = DataPagamento.Date();

                            // Para alguns bancos o retorno da data da tarifa é a data de pagamento do boleto 
                            if(FiltrosParamentros.TipoDataLancamentoTarifa == 02 && !string.IsNullOrWhiteSpace(textoData))
                                registroCNAB.DataTarifa = textoData.Date();
                            else
                                registroCNAB.DataTarifa = DataPagamento.Date();
                            // ValorPago and Baixa are set only for U lines whose code is in the
                            // liquidation list; other titles keep their defaults.
                            registroCNAB.ValorPago = decValorPago;
                            registroCNAB.Baixa = true;
                        }
                    }
                }
            }
            return registros;
        }

        /// <summary>
        /// The first pass collects the nosso número of every T line whose movement code is in
        /// Arquivos.CodigosMovimentoBaixa(). The second pass emits one fee record per title,
        /// leaving out collected titles unless their T code is "28". Each fee is the T amount at
        /// offset 198 plus the U amount at offset 107. No line-length check is made here.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> registrosReturnTarifa = new List<MV_Titulos>();
            string linhaarquivo = String.Empty;
            string nossoNumero = String.Empty;
            string numeroDocumento = String.Empty;
            string dataTarifa = String.Empty;
            string dataTarifaTemp = String.Empty;
            decimal valorTarifa = 0;
            string codOcorrencia = String.Empty;
            // Nosso números from the first pass, read with the same offset and length as in the
            // second pass so the Contains check matches.
            List<string> listaTarifada = new List<string>();
            // True means the current title's fee is skipped. It stays true across lines until the
            // next T line sets it again.
            bool addTarifa = false;
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linhaarquivo = sr.ReadLine();
                    if (linhaarquivo == null) { break; }

                    if (TextoHelper.Substring(linhaarquivo, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linhaarquivo, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linhaarquivo, 37, 20).Trim();
                        listaTarifada.Add(nossoNumero);
                        nossoNumero = String.Empty;
                    }
                }
            }
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linhaarquivo = sr.ReadLine();
                    if (linhaarquivo == null) { break; }

                    // Lines with "0" at offset 7 supply a fallback date from offset 143, kept in
                    // dataTarifaTemp for every later title until another such line replaces it.
                    if (TextoHelper.Substring(linhaarquivo, 7, 1) == "0")
                    {
                        string data = TextoHelper.Substring(linhaarquivo, 143, 2) + "/" + TextoHelper.Substring(linhaarquivo, 145, 2) + "/" + TextoHelper.Substring(linhaarquivo, 147, 4);
                        if (data != "00/00/0000" && data != "  /  /    ") 
                            dataTarifaTemp = data;
                        else 
                            dataTarifaTemp = string.Empty;
                    }

                    codOcorrencia = TextoHelper.Substring(linhaarquivo, 15, 2);

                    switch (TextoHelper.Substring(linhaarquivo, 13, 1))
                    {
                        case "T":
                            nossoNumero = TextoHelper.Substring(linhaarquivo, 37, 20).Trim();
                            // A title whose nosso número was collected is skipped, but a T line
                            // for it with code "28" still yields a fee record.
                            if (!listaTarifada.Contains(nossoNumero) || codOcorrencia == "28")
                            {
                                numeroDocumento = TextoHelper.Substring(linhaarquivo, 58, 15).Trim();
                                // Kept in cents. A T line always ends in continue, so the record
                                // is built on the U line that follows.
                                valorTarifa = TextoHelper.Substring(linhaarquivo, 198, 15).Decimal();
                                addTarifa = false;
                            }
                            else
                            {
                                addTarifa = true;
                            }
                            continue;

                        case "U":
                            if (!addTarifa)
                            {
                                string dataPagamento = TextoHelper.Substring(linhaarquivo, 137, 2) + "/" + TextoHelper.Substring(linhaarquivo, 139, 2) + "/" + TextoHelper.Substring(linhaarquivo, 141, 4);
                                if (dataPagamento == "00/00/0000" || dataPagamento == "  /  /    ")
                                    dataTarifa = string.Empty;
                                else 
                                    dataTarifa = dataPagamento;

                                // Fallback order: the U occurrence date, then the latest header
                                // date, then today.
                                if (dataTarifa == "") dataTarifa = dataTarifaTemp;
                                if (dataTarifa == "") dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                                // Adds the U amount to the T fee: 150 from T plus 50 from U gives
                                // 200 cents, emitted as 2.00.
                                valorTarifa += TextoHelper.Substring(linhaarquivo, 107, 15).Decimal();
                            }
                            break;
                        default:
                            break;
                    }

                    // A zero total or a skipped title emits nothing for this line.
                    if (valorTarifa == 0 | addTarifa) { continue; }

                    else
                    {
                        // Cents become a currency amount once, just before the record is built.
                        valorTarifa = valorTarifa / 100;
                        registrosReturnTarifa.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = numeroDocumento,
                            NossoNumero = nossoNumero,
                            ValorTarifa = valorTarifa,
                            DataTarifa = dataTarifa.Date()
                        });
                        // Resets for the next title. dataTarifa is not reset; the next U line
                        // recomputes it.
                        nossoNumero = String.Empty;
                        numeroDocumento = String.Empty;
                        valorTarifa = 0;
                    }
                }
            }
            return registrosReturnTarifa;
        }

        /// <summary>
        /// Maps the integer movement code to a description; only 6 and 9 have one.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 06: return "Liquidação";
                case 09: return "Baixa";
                default: return string.Empty;
            }
        }
    }
}
