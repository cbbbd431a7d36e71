/*
 * Turns a CNAB 400 return file into title records, one per detail line, in a single pass over the
 * file at FiltrosParamentros.DiretorioArquivo; no separate fee records are produced. Each
 * 400-character line starting with 1 becomes a title with its amounts and dates. When the movement
 * code at offset 108 is 06, 05 or 15 and is also in the liquidation list, the title also gets the
 * paid value, the credit, payment and fee dates, and is marked as settled.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using System;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Daycoval : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            // The returned list holds only title records, in file order.
            return CarregarRetornoBoleto();
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> registros = new List<MV_Titulos>();
            MV_Titulos registroCNAB = new MV_Titulos();
            string linhaArquivo = string.Empty;
            decimal decValorPago = 0;
            string textoData = string.Empty;
            string textoDataPago = string.Empty;
            // The three codes go in as the CNAB 400 list argument with null for CNAB 240, and only
            // CodigosLiquidacao400 of the result is checked below.
            Entidades.MV_CodigosLiquidacao paramRetorno = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, null, new List<string>() { "06", "05", "15" });
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linhaArquivo = sr.ReadLine();
                    if (linhaArquivo == null) { break; }

                    // Lines of any other length, and lines whose first character is not 1, are
                    // skipped, so they add nothing.
                    if (linhaArquivo.Length == 400)
                    {
                        if (TextoHelper.Substring(linhaArquivo, 0, 1).Int() == 1)
                        {
                            registroCNAB = new MV_Titulos();
                            registroCNAB.OcorrenciaCodigoRetorno = TextoHelper.Substring(linhaArquivo, 108, 2);
                            registroCNAB.Layout = Layout.CNAB_400;
                            registroCNAB.Numero = TextoHelper.Substring(linhaArquivo, 116, 10).Trim();
                            registroCNAB.NossoNumero = TextoHelper.Substring(linhaArquivo, 62, 11).Trim();
                            // Amounts are whole cents in 13 digits: 0000000012345 divided by 100
                            // gives 123.45.
                            registroCNAB.Valor = TextoHelper.Substring(linhaArquivo, 152, 13).Decimal() / 100;
                            // The year here has two digits, so the string is dd/MM/yy.
                            registroCNAB.DataVencimento = (TextoHelper.Substring(linhaArquivo, 146, 2) + "/" + TextoHelper.Substring(linhaArquivo, 148, 2) + "/" + TextoHelper.Substring(linhaArquivo, 150, 2)).Date();
                            registroCNAB.ValorRecebido = TextoHelper.Substring(linhaArquivo, 253, 13).Decimal() / 100;
                            registroCNAB.Juros = TextoHelper.Substring(linhaArquivo, 266, 13).Decimal() / 100;
                            registroCNAB.Multa = 0;
                            registroCNAB.Desconto = TextoHelper.Substring(linhaArquivo, 240, 13).Decimal() / 100;
                            registroCNAB.DataPagamento = (TextoHelper.Substring(linhaArquivo, 110, 2) + "/" + TextoHelper.Substring(linhaArquivo, 112, 2) + "/" + TextoHelper.Substring(linhaArquivo, 114, 2)).Date();
                            // Copied before the next line can clear DataPagamento, so the
                            // occurrence date is kept for every code.
                            registroCNAB.DataOcorrencia = registroCNAB.DataPagamento;
                            // Only codes 06, 05 and 15 keep a payment date.
                            if (TextoHelper.Substring(linhaArquivo, 108, 2) != "06" && TextoHelper.Substring(linhaArquivo, 108, 2) != "05" && TextoHelper.Substring(linhaArquivo, 108, 2) != "15") registroCNAB.DataPagamento = null;

                            // Quando é entrada confirmada devo mover o valor
                            if (TextoHelper.Substring(linhaArquivo, 108, 2) == "28")
                            {
                                // ValorRecebido is already divided by 100, so the moved value
                                // needs no further scaling.
                                registroCNAB.Valor = registroCNAB.ValorRecebido;
                                registroCNAB.ValorRecebido = 0;
                            }

                            // Added before the liquidation fields are filled; they are set on
                            // registroCNAB afterwards.
                            registros.Add(registroCNAB);
                            if (!paramRetorno.CodigosLiquidacao400.Contains(TextoHelper.Substring(linhaArquivo, 108, 2)))
                            {
                                // Não muda o valor para Entrada incluida ou Liquidação de título não registrado
                                continue;
                            }
                            else
                            {
                                // Even when the configured list holds more codes, only these three
                                // reach the liquidation fields.
                                if (TextoHelper.Substring(linhaArquivo, 108, 2) == "06" || TextoHelper.Substring(linhaArquivo, 108, 2) == "05" ||
                                   TextoHelper.Substring(linhaArquivo, 108, 2) == "15")
                                {
                                    decValorPago = TextoHelper.Substring(linhaArquivo, 253, 13).Decimal();
                                    if (decValorPago > 0) decValorPago /= 100;

                                    // Passes the payment date through Date() and back so textoData
                                    // is in dd/MM/yyyy form.
                                    textoData = (TextoHelper.Substring(linhaArquivo, 110, 2) + "/" + TextoHelper.Substring(linhaArquivo, 112, 2) + "/" + TextoHelper.Substring(linhaArquivo, 114, 2)).Date().ToString("dd/MM/yyyy");

                                    // The credit date (columns 296-301); a zero or unreadable date
                                    // gives today's date as the credit and fee date.
                                    textoDataPago = TextoHelper.Substring(linhaArquivo, 295, 2) + "/" + TextoHelper.Substring(linhaArquivo, 297, 2) + "/20" + TextoHelper.Substring(linhaArquivo, 299, 2);
                                    if (textoDataPago == "00/00/0000") textoDataPago = DateTime.Now.ToString("dd/MM/yyyy");
                                    try
                                    {
                                        // A valid Td is rewritten as dd/MM/yyyy, so DataCredito
                                        // and DataTarifa both come from the same string.
                                        DateTime Td = textoDataPago.Date();
                                        if (Td == DateTime.MinValue) textoDataPago = DateTime.Now.ToString("dd/MM/yyyy");
                                        else textoDataPago = Td.ToString("dd/MM/yyyy");
                                    }
                                    catch (Exception)
                                    {
                                        textoDataPago = DateTime.Now.ToString("dd/MM/yyyy");
                                    }

                                    // Only code 6 gets "Liquidação"; codes 05 and 15 are settled
                                    // too but get an empty TipoRetorno.
                                    registroCNAB.TipoRetorno = TextoHelper.Substring(linhaArquivo, 108, 2).Int() == 6 ? "Liquidação" : string.Empty;
                                    registroCNAB.DataCredito = textoDataPago.Date();
                                    registroCNAB.DataPagamentoBoleto = textoData.Date();
                                    // The fee date follows the credit date, not the payment date.
                                    registroCNAB.DataTarifa = textoDataPago.Date();
                                    registroCNAB.ValorPago = decValorPago;
                                    registroCNAB.Baixa = true;
                                }
                            }
                        }
                    }
                }
            }
            return registros;
        }
    }
}
