/*
 * Parses a CNAB 240 return file into MV_Titulos in two separate readers of the same path, and
 * Carregar returns their results together. CarregarRetornoBoleto builds one title from each T
 * segment plus the U segment after it. For liquidation codes it also adds settlement data.
 * CarregarRetornoTarifa builds separate Tarifa records, summing the tariff fields of a T/U pair.
 * Both readers reopen FiltrosParamentros.DiretorioArquivo, so the file must stay readable until
 * Carregar returns. Amounts are divided by 100 for two implied decimals.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using System;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class AilosViaCred : BancosBase
    {
        #region Metodos Publicos

        /// <summary>
        /// The list holds boleto titles first and tariff records after them. A title with a tariff
        /// can produce one entry of each kind.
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
        /// titulo carries state across lines: each T replaces it and the following U completes and
        /// adds it. It starts as an empty placeholder, so a U before any T adds that placeholder.
        /// </summary>
        List<MV_Titulos> CarregarRetornoBoleto()
        {
            var titulos = new List<MV_Titulos>();
            var titulo = new MV_Titulos();
            var linha = string.Empty;
            decimal valorTarifa = 0;
            decimal valorPago = 0;
            string dataCredito = string.Empty;
            DateTime? dataPagamentoBoleto = null;

            // The liquidation codes come from the configured filter, the list holding "06" and
            // null. Only CodigosLiquidacao240 is consulted later.
            var codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string> { "06" }, null);

            using (var streamReader = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null) break;
                    // Lines that are not exactly 240 characters are ignored rather than rejected.
                    if (linha.Length != 240) continue;


                    // Segment letter at offset 13. A T opens a new title. Nosso número is the 17
                    // characters from offset 37, and the T tariff at offset 198 is held until the
                    // U arrives.
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        titulo = new MV_Titulos();
                        titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2);
                        titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2);
                        titulo.Layout = Layout.CNAB_240;
                        titulo.Numero = TextoHelper.Substring(linha, 58, 15).Trim();
                        titulo.NossoNumero = TextoHelper.Substring(linha, 37, 17).Trim();
                        titulo.Cliente = TextoHelper.Substring(linha, 148, 40).Trim();
                        // Example: "000000000050000" at offset 81 gives 50000 / 100 = 500.00.
                        titulo.Valor = TextoHelper.Substring(linha, 81, 15).Decimal() / 100;
                        titulo.DataVencimento = (TextoHelper.Substring(linha, 73, 2) + @"/" + TextoHelper.Substring(linha, 75, 2) + @"/" + TextoHelper.Substring(linha, 77, 4)).Date();
                        valorTarifa = TextoHelper.Substring(linha, 198, 15).Decimal() / 100;
                    }
                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        // The U finishes the current title and adds it to the result for any
                        // movement code. The liquidation filter further down only controls the
                        // extra settlement fields.
                        titulo.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                        titulo.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                        titulo.Multa = 0;
                        titulo.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;
                        titulo.DataPagamento = (TextoHelper.Substring(linha, 145, 2) + @"/" + TextoHelper.Substring(linha, 147, 2) + @"/" + TextoHelper.Substring(linha, 149, 4)).Date();
                        titulo.DataOcorrencia = (TextoHelper.Substring(linha, 137, 2) + @"/" + TextoHelper.Substring(linha, 139, 2) + @"/" + TextoHelper.Substring(linha, 141, 4)).Date();

                        // DataPagamento is kept only for movement codes 06 and 09. Any other code
                        // clears it after parsing, although DataOcorrencia is kept.
                        if (TextoHelper.Substring(linha, 15, 2) != "06" && TextoHelper.Substring(linha, 15, 2) != "09")
                            titulo.DataPagamento = null;

                        titulo.ValorTarifa = valorTarifa;
                        titulos.Add(titulo);
                    }
                    // After these checks, only U segments with a liquidation movement code go on.
                    // T lines always stop at the third check.
                    if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U") continue;
                    if (!codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2))) continue;
                    if (TextoHelper.Substring(linha, 13, 1) == "T") continue;


                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        // valorPago repeats ValorRecebido from offset 77. Skipping the division
                        // for zero yields the same 0 either way.
                        valorPago = TextoHelper.Substring(linha, 77, 15).Decimal();
                        if (valorPago > 0)
                            valorPago /= 100;

                        // Credit date at offset 145 falls back to today's date when it is zeroed
                        // or blank.
                        dataCredito = TextoHelper.Substring(linha, 145, 2) + @"/" + TextoHelper.Substring(linha, 147, 2) + @"/" + TextoHelper.Substring(linha, 149, 4);
                        if (dataCredito == "00/00/0000" || dataCredito == "  /  /    ")
                            dataCredito = DateTime.Now.ToString("dd/MM/yyyy");

                        // When the occurrence date at offset 137 converts to DateTime.MinValue,
                        // the credit date is used in its place.
                        dataPagamentoBoleto = (TextoHelper.Substring(linha, 137, 2) + @"/" + TextoHelper.Substring(linha, 139, 2) + @"/" + TextoHelper.Substring(linha, 141, 4)).Date();
                        if (dataPagamentoBoleto == DateTime.MinValue)
                            dataPagamentoBoleto = dataCredito.Date();
                    }

                    // These fields go to the title already added at this U and mark it Baixa.
                    // DataTarifa copies the payment date.
                    titulo.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(linha, 15, 2).Int());
                    titulo.DataCredito = dataCredito.Date();
                    titulo.DataPagamentoBoleto = dataPagamentoBoleto;
                    titulo.DataTarifa = dataPagamentoBoleto;
                    titulo.ValorPago = valorPago;
                    titulo.Baixa = true;
                }
            }

            return titulos;
        }

        /// <summary>
        /// Two passes. The first collects the nosso número of T segments whose movement code is in
        /// Arquivos.CodigosMovimentoBaixa(). The second writes a tariff record for each T/U pair
        /// whose summed tariff is nonzero, except for titles collected in the first pass, which are
        /// only kept when the code is 28.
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

                    // This reader takes 20 characters from offset 37 as nosso número, three more
                    // than the boleto reader, so the trimmed values of the two record kinds may
                    // differ.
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

                    // A '0' at offset 7 marks the file header. Its date at offset 143, unless
                    // zeroed or blank, is the second fallback for the tariff date.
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
                        // Listed titles set cobrancaFinnet and are skipped, except with occurrence
                        // 28. The T tariff at offset 198 is kept unscaled until the U value is
                        // added.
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
                        // Every line that is not a T lands here. The first such line after a T
                        // with a nonzero tariff writes the record, which is normally the U.
                        if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            if (!cobrancaFinnet)
                            {
                                // Tariff date order: U occurrence date, then the header date, then
                                // today's date.
                                dataSegmentoU = TextoHelper.Substring(linha, 137, 2) + @"/" + TextoHelper.Substring(linha, 139, 2) + @"/" + TextoHelper.Substring(linha, 141, 4);
                                if (dataSegmentoU == "00/00/0000" || dataSegmentoU == "  /  /    ")
                                    dataSegmentoU = string.Empty;

                                if (dataSegmentoU == "")
                                    dataSegmentoU = dataDaCredito;

                                if (dataSegmentoU == "")
                                    dataSegmentoU = DateTime.Now.ToString("dd/MM/yyyy");

                                // Example: 120 from the T plus 80 from offset 107 gives 200,
                                // written as 2.00.
                                valorTarifa = valorTarifa + TextoHelper.Substring(linha, 107, 15).Decimal();
                            }
                        }
                        // A zero sum or a skipped title writes nothing.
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

                        // Cleared so that a trailer or other line after the U does not write the
                        // same tariff again.
                        nossoNumero = string.Empty;
                        numero = string.Empty;
                        valorTarifa = 0;
                    }
                }
            }
            return titulos;
        }

        /// <summary>
        /// Code 6 maps to "Liquidação" and 9 to "Baixa". Every other code gives an empty string.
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
