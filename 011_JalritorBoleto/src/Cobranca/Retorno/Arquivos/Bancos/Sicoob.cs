/*
 * Reads a return file at FiltrosParamentros.DiretorioArquivo in which each line is handled as CNAB
 * 400 when it is exactly 400 characters long, and as CNAB 240 otherwise. Carregar first collects
 * title records from CarregarRetornoBoleto, then fee-only records from CarregarRetornoTarifa; the
 * two loaders open the file three times in all. In the 400 layout each detail line is a complete
 * title. In the 240 layout a T segment opens a title and the following U segment completes it.
 * Liquidation codes get baixa data: paid value, credit date, slip payment date and a fee date
 * chosen by FiltrosParamentros.TipoDataLancamentoTarifa.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Util.UI.Mensagens;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Sicoob: BancosBase
    {  
        /// <summary>
        /// Title records come first in the result, followed by fee records.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            var titulos = new List<MV_Titulos>();
            titulos.AddRange(CarregarRetornoBoleto());
            titulos.AddRange(CarregarRetornoTarifa());
            return titulos;
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {            
            var titulos = new List<MV_Titulos>();
            // A 240 U segment that appears before any T segment fills in and adds this
            // placeholder.
            var titulo = new MV_Titulos();
            
            var linha = string.Empty;
            decimal tarifa = 0;
            decimal valorPagoBaixa = 0;

            var dataPagamento = string.Empty;
            var dataPagamentoBoleto = string.Empty;
            // dataCredito is used only to build date strings. dataBoleto is declared outside the
            // loop and holds the slip date of the latest settled 240 record.
            DateTime dataCredito;
            DateTime? dataBoleto = null;

            // The accepted codes are built from the configured list, with "06" passed for the 240
            // layout and "06", "15", "05" for the 400 layout.
            var codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string> { "06" },
                                                                              new List<string> { "06", "15", "05" });
            using (var leitura = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (leitura.BaseStream.CanRead)
                {
                    linha = leitura.ReadLine();
                    if (linha == null)
                        break;

                    // Length alone selects the layout, so a 240 line of any other length,
                    // including a 400-layout header padded differently, goes to the 240 branch.
                    if (linha.Length == 400)
                    {
                        // In the 400 layout only lines whose first character parses as 1 are
                        // detail records; all other lines are skipped.
                        if (TextoHelper.Substring(linha, 0, 1).Int() != 1)
                            continue;

                        #region  Registro detalhe arquivo de 400 posições
                        // Dates in this layout carry two-digit years and are built as dd/MM/yy.
                        // Amounts have 13 digits in cents, so 0000000012345 becomes 123.45.
                        titulo = new MV_Titulos
                            {
                                OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 108, 2),
                                Layout = Layout.CNAB_400,
                                Numero = TextoHelper.Substring(linha, 119, 07).Trim(),
                                NossoNumero = TextoHelper.Substring(linha, 62, 12).Trim().Int().ToString(),
                                Valor = TextoHelper.Substring(linha, 152, 13).Decimal() / 100,
                                DataVencimento = (TextoHelper.Substring(linha, 146, 2) + "/" + TextoHelper.Substring(linha, 148, 2) + "/" + TextoHelper.Substring(linha, 150, 2)).Date(),
                                ValorRecebido = TextoHelper.Substring(linha, 253, 13).Decimal() / 100,
                                Juros = TextoHelper.Substring(linha, 266, 13).Decimal() / 100,
                                Multa = TextoHelper.Substring(linha, 279, 13).Decimal() / 100,
                                Desconto = TextoHelper.Substring(linha, 240, 13).Decimal() / 100,
                                DataPagamento = (TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2)).Date(),
                            };
                        // DataOcorrencia takes the occurrence date from offsets 110–115 before
                        // DataPagamento is cleared for codes other than 06, 05 and 15.
                        titulo.DataOcorrencia = titulo.DataPagamento;

                        // Apenas os abaixo tem data de pagamento
                        if (TextoHelper.Substring(linha, 108, 2) != "06" && TextoHelper.Substring(linha, 108, 2) != "05" && TextoHelper.Substring(linha, 108, 2) != "15")
                            titulo.DataPagamento = null;

                        // For code 28 the amount in the received field is moved to Valor and
                        // ValorRecebido is set to zero.
                        if (TextoHelper.Substring(linha, 108, 2) == "28")
                        {
                            titulo.Valor         = titulo.ValorRecebido;
                            titulo.ValorRecebido = 0;
                        }

                        // Added before the liquidation filter, so every 400 detail line is
                        // returned, with or without baixa data.
                        titulos.Add(titulo);
                        #endregion

                        if (!codigosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2)))
                            continue;

                        #region  Baixa
                        // Even among accepted codes, only 06, 05 and 15 get baixa fields; any
                        // other configured code leaves the record as it is.
                        if (TextoHelper.Substring(linha, 108, 2) == "06" || TextoHelper.Substring(linha, 108, 2) == "05" || TextoHelper.Substring(linha, 108, 2) == "15")
                        {
                            valorPagoBaixa = TextoHelper.Substring(linha, 253, 13).Decimal();
                            if (valorPagoBaixa > 0)
                                valorPagoBaixa = valorPagoBaixa / 100;

                            // The date at offsets 110–115 feeds DataPagamentoBoleto, while the
                            // date at offsets 175–180 becomes the credit date below.
                            dataCredito = (TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2)).Date();

                            dataPagamento = TextoHelper.Substring(linha, 175, 2) + "/" + TextoHelper.Substring(linha, 177, 2) + "/" + TextoHelper.Substring(linha, 179, 2);
                            dataPagamentoBoleto = dataCredito.ToString("dd/MM/yyyy");

                            // For the two EmpresaAtiva values tested here, the credit date is
                            // replaced with the slip date.
                            if (FiltrosParamentros.EmpresaAtiva == 1830 || FiltrosParamentros.EmpresaAtiva == 2070)
                                dataPagamento = dataPagamentoBoleto;

                            if (dataPagamento == "00/00/0000")
                            {
                                dataCredito   = DateTime.Now;
                                dataPagamento = dataCredito.ToString("dd/MM/yyyy");
                            }

                            // A date that reads as DateTime.MinValue or throws while being read is
                            // replaced by today. A readable date is rewritten in dd/MM/yyyy form.
                            try
                            {
                                DateTime dataBaixa = dataPagamento.Date();

                                if (dataBaixa == DateTime.MinValue)
                                {
                                    dataCredito   = DateTime.Now;
                                    dataPagamento = dataCredito.ToString("dd/MM/yyyy");
                                }
                                else
                                    dataPagamento = dataBaixa.ToString("dd/MM/yyyy");
                            }
                            catch (Exception ex)
                            {
                                dataCredito = DateTime.Now;
                                dataPagamento = dataCredito.ToString("dd/MM/yyyy");
                            }

                            titulo.TipoRetorno = RetornaTipoRetornoLayout400(TextoHelper.Substring(linha, 108, 2).Int());
                            titulo.DataCredito = dataPagamento.Date();
                            titulo.DataPagamentoBoleto = dataPagamentoBoleto.Date();

                            // Under the credit-date setting the fee is dated by the credit date.
                            // Otherwise, or when that string is blank, it uses the slip payment
                            // date.
                            if(FiltrosParamentros.TipoDataLancamentoTarifa == (int)TipoDataLancamentoTarifa.DataCrédito && !string.IsNullOrWhiteSpace(dataPagamento))
                                titulo.DataTarifa = dataPagamento.Date();
                            else
                                titulo.DataTarifa = dataPagamentoBoleto.Date();

                            titulo.ValorPago = valorPagoBaixa;
                            titulo.Baixa = true;
                        }
                        else
                            continue;

                        #endregion
                    }
                    else
                    {
                        #region  Registro detalhe arquivo de 240 posições
                        // The 240 offsets here differ from the 400 layout: number at 58, a
                        // 10-character "nosso número" at 37, value at 81, fee at 198 and reason
                        // code at 213.
                        if (TextoHelper.Substring(linha, 13, 1) == "T")
                        {
                            titulo = new MV_Titulos
                            {
                                OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2),
                                OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2),
                                Layout = Layout.CNAB_240,
                                Numero = TextoHelper.Substring(linha, 58, 15).Trim(),
                                NossoNumero = TextoHelper.Substring(linha, 37, 10).Trim().Int().ToString(),
                                Cliente = TextoHelper.Substring(linha, 148, 40).Trim(),
                                Valor = TextoHelper.Substring(linha, 81, 15).Decimal() / 100,
                                DataVencimento = (TextoHelper.Substring(linha, 73, 02) + "/" + TextoHelper.Substring(linha, 75, 02) + "/" + TextoHelper.Substring(linha, 77, 4)).Date(),
                            };
                            // The T segment fee is held in tarifa until the U segment copies it to
                            // ValorTarifa.
                            tarifa = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;
                        }
                        else if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            // The U segment has no fine field, so Multa is zero. The payment date
                            // comes from offsets 145–152 and the occurrence date from offsets
                            // 137–144.
                            titulo.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                            titulo.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                            titulo.Multa = 0;
                            titulo.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;
                            titulo.DataPagamento = (TextoHelper.Substring(linha, 145, 02) + "/" + TextoHelper.Substring(linha, 147, 02) + "/" + TextoHelper.Substring(linha, 149, 04)).Date();
                            titulo.DataOcorrencia = (TextoHelper.Substring(linha, 137, 02) + "/" + TextoHelper.Substring(linha, 139, 02) + "/" + TextoHelper.Substring(linha, 141, 04)).Date();

                            // Apenas os abaixo tem data de pagamento
                            if(TextoHelper.Substring(linha, 15, 2) != "06" && TextoHelper.Substring(linha, 15, 2) != "09")
                                titulo.DataPagamento = null;

                            // The record is added here whatever its code; the filter below decides
                            // only whether baixa fields are added.
                            titulo.ValorTarifa = tarifa;
                            titulos.Add(titulo);
                        }

                        // Lines other than T and U segments end here, so header and trailer lines
                        // never reach the baixa step.
                        if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U")
                            continue;

                        // Unlike the 400 path, the code is matched as read, with no padding.
                        if (!codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2)))
                            continue;

                        //Tarifa
                        if (TextoHelper.Substring(linha, 13, 1) == "T")
                            continue;

                        #region  Baixa                        
                        if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            // The paid value uses the same field as ValorRecebido and stays zero
                            // when the field is zero.
                            valorPagoBaixa = TextoHelper.Substring(linha, 77, 15).Decimal();
                            if (valorPagoBaixa > 0)
                                valorPagoBaixa = valorPagoBaixa / 100;

                            // A zero or blank credit date is replaced by today's date in
                            // dd/MM/yyyy form.
                            dataPagamento = TextoHelper.Substring(linha, 145, 02) + "/" + TextoHelper.Substring(linha, 147, 02) + "/" + TextoHelper.Substring(linha, 149, 04);
                            if (dataPagamento == "00/00/0000" || dataPagamento == "  /  /    ")
                            {
                                dataCredito = DateTime.Now;
                                dataPagamento = dataCredito.ToString("dd/MM/yyyy");
                            }

                            // The slip date is taken from the occurrence-date field. When it reads
                            // as DateTime.MinValue it falls back to the credit date, so
                            // DataPagamentoBoleto is never left at the minimum value.
                            dataBoleto = (TextoHelper.Substring(linha, 137, 02) + "/" + TextoHelper.Substring(linha, 139, 02) + "/" + TextoHelper.Substring(linha, 141, 04)).Date();

                            if (dataBoleto == DateTime.MinValue)
                                dataBoleto = dataPagamento.Date();
                        }

                        // Code 6 gives "Liquidação" and code 9 gives "Baixa". Since the default
                        // list holds only "06", code 9 reaches this step only when it is
                        // configured.
                        titulo.TipoRetorno = RetornaTipoRetornoLayout240(TextoHelper.Substring(linha, 15, 02).Int());
                        titulo.DataCredito = dataPagamento.Date();
                        titulo.DataPagamentoBoleto = dataBoleto;

                        // The fee date follows the same setting as the 400 path, falling back to
                        // the slip date.
                        if (FiltrosParamentros.TipoDataLancamentoTarifa == (int)TipoDataLancamentoTarifa.DataCrédito && !string.IsNullOrWhiteSpace(dataPagamento))
                            titulo.DataTarifa = dataPagamento.Date();
                        else
                            titulo.DataTarifa = dataBoleto;

                        titulo.ValorPago = valorPagoBaixa;
                        titulo.Baixa = true;
                        #endregion
                    }
                    #endregion
                }
            }
            return titulos;
        }

        /// <summary>
        /// Uses the same two passes as the 240 fee logic elsewhere, with this layout's offsets.
        /// Pass one lists the titles whose T segment carries a baixa movement code. Pass two emits
        /// a fee record for every other T/U pair whose fee total is not zero.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            var titulos = new List<MV_Titulos>();
            var linha = string.Empty;
            var nossoNumero = string.Empty;
            var numeroDocumento = string.Empty;
            var dataTarifa = string.Empty;
            var data = string.Empty;
            var ocorrenciaBaixa = string.Empty;
            decimal tarifa = 0.00m;
            // Holds "nosso número" values trimmed but not converted to int, so they keep their
            // leading zeros, unlike the title records.
            var titulosBaixa = new List<string>();
            // Set on each T segment and checked by the U segment that follows it.
            var tarifaPago = false;

            using (var leitura = new StreamReader(FiltrosParamentros.DiretorioArquivo))
                
            {
                while (leitura.BaseStream.CanRead)
                {
                    linha = leitura.ReadLine();
                    if (linha == null)
                        break;

                    #region  Retorna Títulos pago ou baixado 240
                    // Only T segments count. Their code at offsets 15–16 is tested against
                    // Arquivos.CodigosMovimentoBaixa().
                    if (TextoHelper.Substring(linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 10).Trim();
                        titulosBaixa.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                    #endregion
                }
            }

            // A second reader starts again from the top, so every baixa title is already known
            // before any fee is judged.
            using (var leitura = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                
                while (leitura.BaseStream.CanRead)
                {
                    linha = leitura.ReadLine();
                    if (linha == null)
                        break;

                    #region  Data crédito 240
                    // Lines with "0" at offset 7 provide a fallback fee date from offsets 143–150.
                    // Zero or blank dates clear it.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")
                    {
                        var dt = TextoHelper.Substring(linha, 143, 02) + "/" + TextoHelper.Substring(linha, 145, 02) + "/" + TextoHelper.Substring(linha, 147, 04);
                        data = dt != "00/00/0000" && dt != "  /  /    " ? data = dt : data = string.Empty;
                    }
                    #endregion
                    ocorrenciaBaixa = TextoHelper.Substring(linha, 15, 2);

                    #region  Registro detalhe 240
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        // Compared against the baixa list in the same untrimmed-zero form. Code
                        // "28" still produces a fee for a listed title.
                        nossoNumero = TextoHelper.Substring(linha, 37, 10).Trim();
                        //Baixados e pagos são lançados na baixa
                        if (titulosBaixa.Contains(nossoNumero) && ocorrenciaBaixa != "28")
                            tarifaPago = true;
                        else
                        {
                            numeroDocumento = TextoHelper.Substring(linha, 58, 15).Trim();
                            // Raw cents from offset 198; the division by 100 waits until the
                            // record is emitted.
                            tarifa = TextoHelper.Substring(linha, 198, 15).Decimal();
                            tarifaPago = false;
                        }
                    }
                    else if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        if(!tarifaPago)
                        {
                            // The fee date falls back from the U segment's date to the header
                            // date, and then to today's date.
                            dataTarifa = TextoHelper.Substring(linha, 137, 02) + "/" + TextoHelper.Substring(linha, 139, 02) + "/" + TextoHelper.Substring(linha, 141, 04);

                            if (dataTarifa == "00/00/0000" || dataTarifa == "  /  /    ")
                                dataTarifa = string.Empty;
                            else
                                dataTarifa = dataTarifa;

                            if (dataTarifa == "")
                                dataTarifa = data;

                            if (dataTarifa == "")
                                dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                            // The U segment amount at offset 107 is added to the T fee, so 300 + 0
                            // = 300 cents, which becomes 3.00.
                            tarifa += TextoHelper.Substring(linha, 107, 15).Decimal();
                        }
                    }
                    #endregion

                    // Emission happens on the line after a T segment, normally its U segment,
                    // never on the T line itself.
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                        continue;

                    // Pairs settled through baixa, and pairs whose fees add up to zero, produce no
                    // record.
                    if (tarifa == 0 || tarifaPago)
                        continue;

                    tarifa = tarifa / 100;

                    // The fee record carries only identity, amount and date; every other
                    // MV_Titulos field keeps its default.
                    titulos.Add(new MV_Titulos
                    {
                        Tarifa = true,
                        Numero = numeroDocumento,
                        NossoNumero = nossoNumero,
                        ValorTarifa = tarifa,
                        DataTarifa = dataTarifa.Date()
                    });

                    // Resetting after each emitted record keeps one pair's fee from adding onto
                    // the next pair's fee.
                    nossoNumero = string.Empty;
                    numeroDocumento = string.Empty;
                    tarifa = 0;
                }
            }
            return titulos;
        }

        /// <summary>
        /// Codes 5 and 6 both map to "Liquidação" and 15 maps to "Liquidação em cartório". Any
        /// other code, including code 28, gives an empty string.
        /// </summary>
        private string RetornaTipoRetornoLayout400(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 5:
                case 6:
                    return "Liquidação";
                case 15:
                    return "Liquidação em cartório";
                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// Used only by the 240 baixa path; codes other than 6 and 9 give an empty string.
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
