/*
 * Reads a CNAB 240 return file and turns it into MV_Titulos records in two independent readers
 * over the same path. The boleto reader pairs each T segment with the U segment after it. The
 * tariff reader emits separate records flagged Tarifa. Carregar concatenates the two lists. Each
 * reader reopens FiltrosParamentros.DiretorioArquivo, so the file must stay in place for the whole
 * call. Amounts are 15-digit integers with two implied decimals, and dates are DDMMYYYY text
 * rebuilt as dd/MM/yyyy before conversion.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using System;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class ABCBrasil : BancosBase
    {
        #region Metodos Publicos

        /// <summary>
        /// Boleto records come first and tariff records after them. A title with a tariff can
        /// therefore appear once as a boleto and again as a tariff.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            var titulos = new List<MV_Titulos>();
            titulos.AddRange(CarregarRetornoBoleto());
            titulos.AddRange(CarregarRetornoTarifa());
            return titulos;
        }

        #endregion
        #region Metodos Privados

        /// <summary>
        /// Walks the file once and keeps the last T segment in titulo so that the next U can
        /// complete it. Because titulo starts as a placeholder, a U with no earlier T fills and
        /// adds that placeholder.
        /// </summary>
        List<MV_Titulos> CarregarRetornoBoleto()
        {
            var titulos = new List<MV_Titulos>();
            var titulo = new MV_Titulos();
            var linha = string.Empty;
            decimal valorTarifa = 0;
            decimal vlValorDaTarifa = 0;
            string dataDaTarifa = string.Empty;
            DateTime? dataPagamentoBoleto = null;

            // Built from the configured codes, the list holding "06" and null. Only
            // CodigosLiquidacao240 is read below.
            var codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string> { "06" }, null);

            using (var streamReader = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null) break;
                    // Only full 240-character records are considered. Lines of any other length
                    // are skipped without error.
                    if (linha.Length != 240) continue;                    

                    // Offset 13 holds the segment letter. A T starts a new title, and its tariff
                    // at offset 198 is held in valorTarifa until the following U copies it.
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        titulo = new MV_Titulos();
                        titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2);
                        titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2);
                        titulo.Layout = Layout.CNAB_240;
                        titulo.Numero = TextoHelper.Substring(linha, 58, 15).Trim();
                        titulo.NossoNumero = TextoHelper.Substring(linha, 46, 11).Trim();
                        titulo.Cliente = TextoHelper.Substring(linha, 148, 40).Trim();
                        // Example: "000000000012345" at offset 81 becomes 12345 / 100 = 123.45.
                        titulo.Valor = TextoHelper.Substring(linha, 81, 15).Decimal() / 100;
                        titulo.DataVencimento = (TextoHelper.Substring(linha, 73, 2) + @"/" + TextoHelper.Substring(linha, 75, 2) + @"/" + TextoHelper.Substring(linha, 77, 4)).Date();
                        valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;
                    }
                    // The U completes the title from the last T and adds it to the result whatever
                    // its movement code. The liquidation filter below only decides whether the
                    // settlement fields are set.
                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        titulo.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                        titulo.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                        // Multa is fixed at zero; no field of the U segment is read for it.
                        titulo.Multa = 0;
                        titulo.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;                       
                        titulo.DataPagamento = (TextoHelper.Substring(linha, 145, 2) + @"/" + TextoHelper.Substring(linha, 147, 2) + @"/" + TextoHelper.Substring(linha, 149, 4)).Date();
                        titulo.DataOcorrencia = (TextoHelper.Substring(linha, 137, 2) + @"/" + TextoHelper.Substring(linha, 139, 2) + @"/" + TextoHelper.Substring(linha, 141, 4)).Date();
                        titulo.ValorTarifa = valorTarifa;
                        titulos.Add(titulo);
                    }
                    // Past these three checks, only U segments whose movement code is a
                    // liquidation code continue. T lines always stop at the third check.
                    if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U") continue;
                    if (!codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2))) continue;
                    if (TextoHelper.Substring(linha, 13, 1) == "T") continue;


                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        // This is the same paid amount as ValorRecebido. The > 0 guard changes
                        // nothing for zero, since 0 / 100 is 0.
                        vlValorDaTarifa = TextoHelper.Substring(linha, 77, 15).Decimal();
                        if (vlValorDaTarifa > 0)
                            vlValorDaTarifa /= 100;

                        // Credit date comes from offset 145. When it is all zeros or blank,
                        // today's date replaces it, so a liquidated title always gets a
                        // DataCredito.
                        dataDaTarifa = TextoHelper.Substring(linha, 145, 2) + @"/" + TextoHelper.Substring(linha, 147, 2) + @"/" + TextoHelper.Substring(linha, 149, 4);
                        if (dataDaTarifa == "00/00/0000" | dataDaTarifa == "  /  /    ")
                            dataDaTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                        // Occurrence date comes from offset 137. A result equal to
                        // DateTime.MinValue is replaced by the credit date.
                        dataPagamentoBoleto = (TextoHelper.Substring(linha, 137, 2) + @"/" + TextoHelper.Substring(linha, 139, 2) + @"/" + TextoHelper.Substring(linha, 141, 4)).Date();
                        if (dataPagamentoBoleto == DateTime.MinValue)
                            dataPagamentoBoleto = dataDaTarifa.Date();
                    }

                    // These assignments go to the title that was added at this U. ValorPago
                    // receives vlValorDaTarifa, which here holds the paid amount from offset 77,
                    // and DataTarifa reuses the payment date.
                    titulo.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(linha, 15, 2).Int());
                    titulo.DataCredito = dataDaTarifa.Date();
                    titulo.DataPagamentoBoleto = dataPagamentoBoleto;
                    titulo.DataTarifa = dataPagamentoBoleto;
                    titulo.ValorPago = vlValorDaTarifa;
                    titulo.Baixa = true;
                }
            }

            return titulos;
        }

        /// <summary>
        /// First pass: lists the nosso número of every T segment whose movement code is in
        /// Arquivos.CodigosMovimentoBaixa(). Second pass: emits one record per T/U pair with a
        /// nonzero tariff, skipping listed titles unless their code is 28.
        /// </summary>
        List<MV_Titulos> CarregarRetornoTarifa()
        {
            var titulos = new List<MV_Titulos>();
            var linha = string.Empty;
            var nossoNumero = string.Empty;
            var numero = string.Empty;
            var dataSegmentoU = string.Empty;
            var dataDaCredito = string.Empty;
            decimal valorTarifa = 0;
            var titulosBaixa = new List<string>();
            bool cobrancaFinnet = false;

            using (var streamReader = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null) break;

                    // Nosso número here is 20 characters from offset 37. The boleto reader uses 11
                    // characters from offset 46 instead, so the NossoNumero text of the two record
                    // kinds can differ for one title.
                    if (TextoHelper.Substring(linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        titulosBaixa.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                }
            }
            using (var streamReader = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();

                    if (linha == null) break;

                    // Offset 7 is the record type, and '0' is the file header. Its date at offset
                    // 143 becomes the fallback tariff date for later U segments, or empty when
                    // zeroed or blank.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")
                    {
                        var data = TextoHelper.Substring(linha, 143, 2) + @"/" + TextoHelper.Substring(linha, 145, 2) + @"/" + TextoHelper.Substring(linha, 147, 4);
                        if (data != "00/00/0000" && data != "  /  /    ")
                            dataDaCredito = data;
                        else
                            dataDaCredito = string.Empty;
                    }

                    var codOcorrencia = TextoHelper.Substring(linha, 15, 2);
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        // A title on the baixa list is marked with cobrancaFinnet and skipped,
                        // unless this occurrence is 28, which keeps it. The tariff from offset 198
                        // stays unscaled here and is divided only once, below.
                        if (!titulosBaixa.Contains(nossoNumero) || codOcorrencia == "28")  // Código 28 = Débito de tarifas/custas.
                        {
                            numero = TextoHelper.Substring(linha, 58, 15).Trim();
                            valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal();
                            cobrancaFinnet = false;
                        }
                        else
                            cobrancaFinnet = true;
                    }
                    else
                    {
                        // This branch runs for every line that is not a T, so the record is
                        // written at the first such line after a T with a nonzero tariff, normally
                        // its U.
                        if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            if (!cobrancaFinnet)
                            {
                                // The tariff date falls back in order: the U occurrence date at
                                // offset 137, then the header date, then today's date.
                                dataSegmentoU = TextoHelper.Substring(linha, 137, 2) + @"/" + TextoHelper.Substring(linha, 139, 2) + @"/" + TextoHelper.Substring(linha, 141, 4);
                                if (dataSegmentoU == "00/00/0000" || dataSegmentoU == "  /  /    ")
                                    dataSegmentoU = string.Empty;

                                if (dataSegmentoU == "")
                                    dataSegmentoU = dataDaCredito;

                                if (dataSegmentoU == "")
                                    dataSegmentoU = DateTime.Now.ToString("dd/MM/yyyy");

                                // Example: 250 from the T plus 100 from offset 107 gives 350,
                                // which becomes 3.50 after the division.
                                valorTarifa = valorTarifa + TextoHelper.Substring(linha, 107, 15).Decimal();
                            }
                        }
                        // Nothing is written when the sum is zero or the title was skipped.
                        if (valorTarifa == 0 || cobrancaFinnet) continue;
                                        
                        valorTarifa = valorTarifa / 100;

                        titulos.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = numero,
                            NossoNumero = nossoNumero,
                            ValorTarifa = valorTarifa,
                            DataTarifa = dataSegmentoU.Date()
                        });

                        // These values are reset after writing, so a trailer or other non-T line
                        // that follows cannot emit the same tariff a second time.
                        nossoNumero = string.Empty;
                        numero = string.Empty;
                        valorTarifa = 0;
                    }
                }
            }
            return titulos;
        }

        /// <summary>
        /// Maps movement codes 6 and 9 to their labels. Any other liquidation code leaves
        /// TipoRetorno as an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6: return "Liquidação";
                case 9: return "Baixa";
            }
            return string.Empty;
        }
        #endregion
    }
}
