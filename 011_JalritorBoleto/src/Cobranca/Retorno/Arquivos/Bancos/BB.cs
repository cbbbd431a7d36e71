/*
 * Parses a charge return file into MV_Titulos entries, reading the same path once for titles and
 * once for tariffs and joining both lists in Carregar. The title reader handles both layouts in
 * one loop. Lines of exactly 400 characters are read as CNAB 400 detail records, and any other
 * line as a CNAB 240 segment, where a T segment opens a title and the following U segment
 * completes and lists it. Codes in the liquidation list also mark the title as written off, with a
 * paid amount and dates. The tariff reader first collects some nosso números, then emits tariff
 * rows for the other titles.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class BB : BancosBase
    {
        /// <summary>
        /// Boleto entries come first and tariff entries after them. Each helper opens the file
        /// itself, so the file is read three times in all.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            var listaRetorno = new List<MV_Titulos>();

            listaRetorno.AddRange(CarregarRetornoBoleto());
            listaRetorno.AddRange(CarregarRetornoTarifa());

            return listaRetorno;
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            var listaRetorno = new List<MV_Titulos>();
            // Starts as an empty instance so that a U segment arriving before any T segment still
            // has an object to fill.
            MV_Titulos retorno = new MV_Titulos();
            string linha = string.Empty;
            decimal valorTarifa = 0;
            decimal valorPago = 0;
            DateTime? dataEfetivaCredito = null;
            DateTime? dataLiquidacao = null;

            MV_CodigosLiquidacao codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(
                FiltrosParamentros.CodigosLiquidacao,
                new List<string> { "06", "17" },
                new List<string> { "06", "15" });

            using (var sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linha = sr.ReadLine();

                    if (linha == null) { break; }

                    // Only detail records whose first character is 7 are kept. Other 400-character
                    // lines are skipped.
                    if (linha.Length == 400)
                    {
                        if (TextoHelper.Substring(linha, 0, 1).Int() != 7) { continue; }

                        retorno = new MV_Titulos();
                        retorno.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 108, 2);
                        retorno.Layout = Layout.CNAB_400;
                        retorno.Numero = TextoHelper.Substring(linha, 116, 10).Trim();
                        retorno.NossoNumero = TextoHelper.Substring(linha, 63, 17).Trim();
                        // Amounts carry no decimal point, so dividing by 100 gives the value:
                        // 0000000012345 becomes 123.45.
                        retorno.Valor = TextoHelper.Substring(linha, 152, 13).Decimal() / 100;
                        retorno.DataVencimento = $"{TextoHelper.Substring(linha, 146, 2)}/{TextoHelper.Substring(linha, 148, 2)}/{TextoHelper.Substring(linha, 150, 2)}".Date();
                        retorno.ValorRecebido = TextoHelper.Substring(linha, 253, 13).Decimal() / 100;
                        retorno.Juros = TextoHelper.Substring(linha, 266, 13).Decimal() / 100;
                        retorno.Multa = TextoHelper.Substring(linha, 279, 13).Decimal() / 100;
                        retorno.Desconto = TextoHelper.Substring(linha, 240, 13).Decimal() / 100;
                        retorno.DataPagamento = $"{TextoHelper.Substring(linha, 110, 2)}/{TextoHelper.Substring(linha, 112, 2)}/{TextoHelper.Substring(linha, 114, 2)}".Date();
                        retorno.DataOcorrencia = retorno.DataPagamento;

                        // The payment date is kept only for codes 06 and 15, whatever the
                        // configured liquidation list says. The occurrence date keeps the raw date
                        // either way.
                        if (TextoHelper.Substring(linha, 108, 2) != "06" &&
                            TextoHelper.Substring(linha, 108, 2) != "15")
                        {
                            retorno.DataPagamento = null;
                        }

                        valorTarifa = TextoHelper.Substring(linha, 181, 7).Decimal() / 100;

                        retorno.ValorTarifa = valorTarifa;

                        // The title is listed before the liquidation check, so every detail record
                        // appears in the result. Because the list holds the same object, the
                        // assignments below still change the listed entry.
                        listaRetorno.Add(retorno);

                        if (!codigosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2)))
                        {
                            continue;
                        }

                        // The amount received, columns 253–265 divided by 100.
                        valorPago = TextoHelper.Substring(linha, 253, 13).Decimal();

                        if (valorPago > 0) valorPago /= 100;

                        // Unlike the due and payment dates, the credit date gets an explicit 20
                        // century prefix before parsing.
                        dataEfetivaCredito = $"{TextoHelper.Substring(linha, 175, 2)}/{TextoHelper.Substring(linha, 177, 2)}/20{TextoHelper.Substring(linha, 179, 2)}".Date();

                        // When the parsed credit date equals DateTime.MinValue, the occurrence
                        // date stands in, so DataCredito and DataTarifa still get a value.
                        if (dataEfetivaCredito == DateTime.MinValue) dataEfetivaCredito = retorno.DataOcorrencia;

                        retorno.TipoRetorno = RetornaTipoRetornoLayout400(TextoHelper.Substring(linha, 108, 2).Int());
                        retorno.DataCredito = dataEfetivaCredito;

                        // Prefers the occurrence date and uses the credit date only when the
                        // occurrence date comes out as DateTime.MinValue.
                        if (retorno.DataOcorrencia.Date() == DateTime.MinValue)
                            retorno.DataPagamentoBoleto = dataEfetivaCredito;
                        else
                            retorno.DataPagamentoBoleto = retorno.DataOcorrencia.Date();

                        retorno.DataTarifa = dataEfetivaCredito;
                        retorno.ValorPago = valorPago;
                        retorno.Baixa = true;

                        continue;
                    }

                    // Outside CNAB 400, only T and U segments, identified by the character at
                    // index 13, are read. Headers, trailers and other segments are skipped.
                    if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U") { continue; }

                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        // A new title holds identification, face value, due date and the T part of
                        // the tariff. It is not listed until its U segment arrives.
                        retorno = new MV_Titulos();
                        retorno.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2);
                        retorno.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2);
                        retorno.Layout = Layout.CNAB_240;
                        retorno.Numero = TextoHelper.Substring(linha, 58, 15).Trim();
                        retorno.NossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        retorno.Valor = TextoHelper.Substring(linha, 81, 15).Decimal() / 100;
                        retorno.DataVencimento = $"{TextoHelper.Substring(linha, 73, 2)}/{TextoHelper.Substring(linha, 75, 2)}/{TextoHelper.Substring(linha, 77, 4)}".Date();
                        // Starts the tariff, and the U segment adds its own part. For example,
                        // 000000000000250 on T and 000000000000050 on U give 2.50 + 0.50 = 3.00.
                        valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;
                    }

                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        retorno.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                        retorno.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                        retorno.Multa = 0;
                        retorno.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;
                        retorno.DataPagamento = $"{TextoHelper.Substring(linha, 137, 2)}/{TextoHelper.Substring(linha, 139, 2)}/{TextoHelper.Substring(linha, 141, 4)}".Date();
                        retorno.DataOcorrencia = retorno.DataPagamento;

                        // Same rule as CNAB 400 but with codes 06 and 17: any other movement code
                        // keeps the occurrence date and drops the payment date.
                        if (TextoHelper.Substring(linha, 15, 2) != "06" && TextoHelper.Substring(linha, 15, 2) != "17")
                        {
                            retorno.DataPagamento = null;
                        }

                        valorTarifa += TextoHelper.Substring(linha, 107, 15).Decimal() / 100;

                        retorno.ValorTarifa = valorTarifa;

                        listaRetorno.Add(retorno);
                    }

                    // The code is padded to two digits before the lookup. T segments in the list
                    // stop at the next check, so the settlement fields below are only written from
                    // U segments.
                    if (!codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2).PadLeft(2, '0'))) { continue; }

                    if (TextoHelper.Substring(linha, 13, 1) == "T") continue;

                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        valorPago = TextoHelper.Substring(linha, 77, 15).Decimal();
                        if (valorPago > 0) valorPago /= 100;

                        dataLiquidacao = $"{TextoHelper.Substring(linha, 137, 2)}/{TextoHelper.Substring(linha, 139, 2)}/{TextoHelper.Substring(linha, 141, 4)}".Date();
                        dataEfetivaCredito = $"{TextoHelper.Substring(linha, 145, 2)}/{TextoHelper.Substring(linha, 147, 2)}/{TextoHelper.Substring(linha, 149, 4)}".Date();

                        // When EmpresaAtiva equals 1830, the liquidation date replaces the credit
                        // date read from the file.
                        if (FiltrosParamentros.EmpresaAtiva == 1830) dataEfetivaCredito = dataLiquidacao;

                        // A credit date that parses to DateTime.MinValue falls back to the current
                        // time.
                        if (dataEfetivaCredito == DateTime.MinValue) dataEfetivaCredito = DateTime.Now;
                    }

                    // Only codes 6 and 17 have labels. Any other configured code marks the title
                    // as written off with an empty type.
                    retorno.TipoRetorno = RetornaTipoRetornoLayout240(TextoHelper.Substring(linha, 15, 2).Int());
                    retorno.DataCredito = dataEfetivaCredito.Date();
                    retorno.DataPagamentoBoleto = dataLiquidacao.Date();

                    retorno.DataTarifa = dataEfetivaCredito.Date();
                    retorno.ValorPago = valorPago;
                    retorno.Baixa = true;
                }
            }

            return listaRetorno;
        }

        /// <summary>
        /// The first pass collects nosso números of T segments with codes 06, 09 or 17. The second
        /// builds one entry per title whose summed T and U tariff is not zero, skipping collected
        /// titles unless their T code is 28.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            var listaRetorno = new List<MV_Titulos>();
            string linha = string.Empty;
            string nosso = string.Empty;
            string numero = string.Empty;
            string dataCredito = string.Empty;
            string movimento = string.Empty;
            decimal valorTarifa = 0;
            string dataTarifaDetalhe = string.Empty;
            List<string> listaNossoNumero = new List<string>();
            // Set by each T segment and read by the lines after it, so a skipped title's U segment
            // adds nothing and creates no entry.
            bool ignoraServicosBB = false;

            using (var sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linha = sr.ReadLine();

                    if (linha == null) { break; }

                    if (TextoHelper.Substring(linha, 13, 1) == "T" &&
                        Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        nosso = TextoHelper.Substring(linha, 37, 20).Trim();
                        listaNossoNumero.Add(nosso);
                        nosso = string.Empty;
                    }
                }
            }

            using (var sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linha = sr.ReadLine();

                    if (linha == null) { break; }

                    // Lines with '0' at index 7 give a fallback date from columns 143–150. An
                    // all-zero or blank date clears it, so an earlier value is not carried
                    // forward.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")
                    {
                        var data = $"{TextoHelper.Substring(linha, 143, 2)}/{TextoHelper.Substring(linha, 145, 2)}/{TextoHelper.Substring(linha, 147, 4)}";
                        if (data != "00/00/0000" && data != "  /  /    ") dataTarifaDetalhe = data;
                        else dataTarifaDetalhe = string.Empty;
                    }

                    movimento = TextoHelper.Substring(linha, 15, 2);

                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        nosso = TextoHelper.Substring(linha, 37, 20).Trim();

                        if (!listaNossoNumero.Contains(nosso) || movimento == "28")
                        {
                            numero = TextoHelper.Substring(linha, 58, 15).Trim();
                            // Kept in raw cents until the entry is built, so the U part is added
                            // before a single division by 100.
                            valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal();
                            ignoraServicosBB = false;
                        }
                        else
                        {
                            ignoraServicosBB = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            if (!ignoraServicosBB)
                            {
                                var data = $"{TextoHelper.Substring(linha, 137, 2)}/{TextoHelper.Substring(linha, 139, 2)}/{TextoHelper.Substring(linha, 141, 4)}";
                                if (data == "00/00/0000" || data == "  /  /    ") dataCredito = string.Empty;
                                else dataCredito = data;

                                if (dataCredito == "") dataCredito = dataTarifaDetalhe;
                                // The credit date falls back first to the header-line date, then
                                // to today as dd/MM/yyyy.
                                if (dataCredito == "") dataCredito = DateTime.Now.ToString("dd/MM/yyyy");

                                valorTarifa += TextoHelper.Substring(linha, 107, 15).Decimal();
                            }
                        }

                        // Every non-T line reaches this check, not only U segments. A zero sum or
                        // a skipped title emits nothing and leaves the running values as they are.
                        if (valorTarifa == 0 | ignoraServicosBB) { continue; }

                        // For example, a raw 150 from T plus 50 from U gives 200, stored as 2.00.
                        valorTarifa = valorTarifa / 100;

                        listaRetorno.Add(new MV_Titulos { Tarifa = true, Numero = numero, NossoNumero = nosso, ValorTarifa = valorTarifa, DataTarifa = dataCredito.Date() });

                        // Reset after emitting, so later lines cannot emit the same tariff again
                        // before the next T segment.
                        nosso = string.Empty;
                        numero = string.Empty;
                        valorTarifa = 0;
                    }
                }
            }

            return listaRetorno;
        }

        private string RetornaTipoRetornoLayout400(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6: return "Liquidação";
                case 15: return "Liquidação em cartório";
                default: return string.Empty;
            }
        }

        /// <summary>
        /// Differs from the CNAB 400 labels only in using code 17 where CNAB 400 uses 15.
        /// Unlabelled codes give an empty string.
        /// </summary>
        private string RetornaTipoRetornoLayout240(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6: return "Liquidação";
                case 17: return "Liquidação após baixa ou liquidação título não registrado";
                default: return string.Empty;
            }
        }
    }
}
