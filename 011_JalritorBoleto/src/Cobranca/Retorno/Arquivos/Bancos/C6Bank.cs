/*
 * Parses a fixed-width CNAB 400 return file and returns one MV_Titulos per detail record. Each
 * title is added to the list as soon as its basic fields are read. Records whose occurrence code
 * is in the configured liquidation set then get settlement data written onto that same object:
 * credit date, paid value and Baixa. The file path and the liquidation codes come from the shared
 * BancosBase.FiltrosParamentros, so those must be set before Carregar is called.
 */
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using System;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class C6Bank : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            return CarregarRetornoBoleto();
        }

        /// <summary>
        /// Reads the file line by line. The loop ends only when ReadLine returns null; CanRead
        /// stays true while the reader is open.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> result;
            List<MV_Titulos> listaTitulos = new List<MV_Titulos>();
            MV_Titulos titulos = new MV_Titulos();
            string linha = string.Empty;
            decimal valorPago = default(decimal);
            string dataCreditoStr = string.Empty;
            // Passes the bank's settlement codes 06 to 09 together with the configured codes. Only
            // the CodigosLiquidacao400 set of the result is checked below.
            MV_CodigosLiquidacao codigosLiquidacao = Jalritor.Boleto.Cobranca.Retorno.Arquivos.Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, null, new System.Collections.Generic.List<string>
            {
                "06",
                "07",
                "08",
                "09"
            });
            using (StreamReader streamReader = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }
                    // NUL characters are removed before the length check, so a 402-character line
                    // that carries two NULs still counts as a 400-column record.
                    linha = linha.Replace(Convert.ToChar(0).ToString(), "");
					if (linha.Length == 400)
                    {
						// Only detail records, with 1 in the first column, are parsed; header and
						// trailer lines are skipped.
						if (!(ConversorHelper.Int(TextoHelper.Substring(linha, 0, 1)) == 1))
						{
							continue;
						}
						titulos = new MV_Titulos();
						titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 108, 2);
						titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 377, 2);
						titulos.Layout = Layout.CNAB_400;
						titulos.Numero = TextoHelper.Substring(linha, 116, 10).Trim();
						titulos.NossoNumero = TextoHelper.Substring(linha, 63, 11).Trim();
						// Amounts are 13 digits in cents, so 0000000012345 becomes 123.45.
						titulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(linha, 152, 13)) / 100m;
						titulos.DataVencimento = new DateTime?(ConversorHelper.Date(TextoHelper.Substring(linha, 146, 2) + "/" + TextoHelper.Substring(linha, 148, 2) + "/" + TextoHelper.Substring(linha, 150, 2)));
						titulos.ValorRecebido = ConversorHelper.Decimal(TextoHelper.Substring(linha, 253, 13)) / 100m;
						titulos.Juros = ConversorHelper.Decimal(TextoHelper.Substring(linha, 266, 13)) / 100m;
						titulos.Multa = 0m;
						titulos.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(linha, 240, 13)) / 100m;
						titulos.DataPagamento = new DateTime?(ConversorHelper.Date(TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2)));
						titulos.DataOcorrencia = titulos.DataPagamento;
						// DataPagamento is kept only for settlement codes 06 to 09. DataOcorrencia
						// was copied above, so it keeps the date for every code.
						if (TextoHelper.Substring(linha, 108, 2) != "06" && TextoHelper.Substring(linha, 108, 2) != "07" && TextoHelper.Substring(linha, 108, 2) != "08" && TextoHelper.Substring(linha, 108, 2) != "09")
						{
							titulos.DataPagamento = null;
						}
						// For occurrence 28 the amount in the received field is moved into Valor
						// and ValorRecebido is zeroed.
						if (TextoHelper.Substring(linha, 108, 2) == "28")
						{
							titulos.Valor = titulos.ValorRecebido;
							titulos.ValorRecebido = 0m;
						}
						// The title is listed before the liquidation check, so every detail record
						// is returned. The settlement fields below are set on the same object
						// already in the list.
						listaTitulos.Add(titulos);
                        if (!codigosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2)))
                        {
                            continue;
                        }
                        // The condition holds when the code is 06, 07, 08 or 09, so configured
                        // codes outside that range are listed but get no settlement data.
                        if (!(!(TextoHelper.Substring(linha, 108, 2) == "06") && !(TextoHelper.Substring(linha, 108, 2) == "07") && !(TextoHelper.Substring(linha, 108, 2) == "08")) || TextoHelper.Substring(linha, 108, 2) == "09")
                        {
                            // The paid value is divided by 100 only when it is positive; zero
                            // stays zero.
                            valorPago = ConversorHelper.Decimal(TextoHelper.Substring(linha, 253, 13));
                            if (valorPago > 0m)
                            {
                                valorPago /= 100m;
                            }
                            // The credit date at offset 295 uses a two-digit year with 20
                            // prepended, so 150324 becomes 15/03/2024. A zero or blank field falls
                            // back to the occurrence date at offset 110.
                            dataCreditoStr = TextoHelper.Substring(linha, 295, 2) + "/" + TextoHelper.Substring(linha, 297, 2) + "/20" + TextoHelper.Substring(linha, 299, 2);
                            if (dataCreditoStr == "00/00/2000" || dataCreditoStr == "  /  /20  ")
                            {
                                dataCreditoStr = TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/20" + TextoHelper.Substring(linha, 114, 2);
                            }
                            // Normalises the credit date to dd/MM/yyyy. If it converts to
                            // DateTime.MinValue or throws, today's date is used.
                            try
                            {
                                DateTime data = ConversorHelper.Date(dataCreditoStr);
                                if (data == DateTime.MinValue)
                                {
                                    dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
                                }
                                else
                                {
                                    dataCreditoStr = data.ToString("dd/MM/yyyy");
                                }
                            }
                            catch (Exception)
                            {
                                dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
                            }
                            titulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(linha, 108, 2)));
                            titulos.DataCredito = new DateTime?(ConversorHelper.Date(dataCreditoStr));
                            // The boleto payment date is the occurrence date, unless that converts
                            // to MinValue, in which case the credit date is used.
                            if (ConversorHelper.Date(titulos.DataOcorrencia) == DateTime.MinValue)
                            {
                                titulos.DataPagamentoBoleto = new DateTime?(ConversorHelper.Date(dataCreditoStr));
                            }
                            else
                            {
                                titulos.DataPagamentoBoleto = new DateTime?(ConversorHelper.Date(titulos.DataOcorrencia));
                            }
                            titulos.DataTarifa = new DateTime?(ConversorHelper.Date(dataCreditoStr));
                            titulos.ValorPago = valorPago;
                            titulos.Baixa = true;
                        }
					}
                }
            }
            result = listaTitulos;
            return result;
        }

        /// <summary>
        /// Maps the numeric occurrence code to a settlement label. Any code other than 6 to 9 gives
        /// an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            string result;
            switch (codTipoRetorno)
            {
                case 6:
                    result = "Liquidação Normal";
                    break;
                case 7:
                    result = "Liquidação após Baixa";
                    break;
                case 8:
                    result = "Liquidação em Cartório";
                    break;
                case 9:
                    result = "Baixa Simples";
                    break;
                default:
                    result = string.Empty;
                    break;
            }
            return result;
        }
    }
}
