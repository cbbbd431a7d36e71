/*
 * Parses a CNAB 400 return file and returns only settled titles: detail records whose occurrence
 * is in the configured liquidation set and is also 06, 15 or 17. Other records produce no entry.
 * Each entry carries the paid value and the credit, payment and fee dates, with Valor set to zero.
 * The file path and liquidation codes come from BancosBase.FiltrosParamentros.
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

	public class CitiBank : BancosBase
	{
		public override List<MV_Titulos> Carregar()
		{
			return CarregarRetornoBoleto();
		}

		private List<MV_Titulos> CarregarRetornoBoleto()
		{
			List<MV_Titulos> result;
			List<MV_Titulos> listaTitulos = new List<MV_Titulos>();
			MV_Titulos titulos = new MV_Titulos();
			string linha = string.Empty;
			string dataPagStr = string.Empty;
			string dataCreditoStr = string.Empty;
			// Passes the codes 06, 15 and 17 together with the configured codes. Only
			// CodigosLiquidacao400 of the result is checked.
			MV_CodigosLiquidacao codigosLiquidacao = Jalritor.Boleto.Cobranca.Retorno.Arquivos.Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, null, new System.Collections.Generic.List<string>
			{
				"06",
				"15",
				"17"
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
					if (ConversorHelper.Int(TextoHelper.Substring(linha, 0, 1)) == 1)
					{
						// Besides being a detail record (1 in the first column), the line must
						// have 1 or 2 at offset 107.
						if (TextoHelper.Substring(linha, 107, 1) == "1" || TextoHelper.Substring(linha, 107, 1) == "2")
						{
							if (codigosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2)))
							{
								if (!(!(TextoHelper.Substring(linha, 108, 2) == "06") && !(TextoHelper.Substring(linha, 108, 2) == "15")) || TextoHelper.Substring(linha, 108, 2) == "17")
								{
									titulos = new MV_Titulos();
									titulos.NossoNumero = TextoHelper.Substring(linha, 64, 12).Trim();
									titulos.Valor = 0m;
									// Paid value in cents from offset 253, so 0000000012345
									// becomes 123.45.
									titulos.ValorPago = ConversorHelper.Decimal(TextoHelper.Substring(linha, 253, 13)) / 100m;
									dataCreditoStr = TextoHelper.Substring(linha, 295, 2) + "/" + TextoHelper.Substring(linha, 297, 2) + "/" + TextoHelper.Substring(linha, 299, 2);
									dataPagStr = TextoHelper.Substring(linha, 110, 2) + "/" + TextoHelper.Substring(linha, 112, 2) + "/" + TextoHelper.Substring(linha, 114, 2);
									if (dataCreditoStr == "00/00/0000")
									{
										dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
									}
									// Normalises the credit date to dd/MM/yyyy, using today's date
									// when the date converts to MinValue or throws. A Friday
									// credit date is then moved three days ahead to the following
									// Monday.
									try
									{
										DateTime dt = ConversorHelper.Date(dataCreditoStr);
										if (dt == DateTime.MinValue)
										{
											dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
										}
										else
										{
											dataCreditoStr = dt.ToString("dd/MM/yyyy");
										}
										if (ConversorHelper.Date(dataCreditoStr).DayOfWeek == DayOfWeek.Friday)
										{
											dataCreditoStr = ConversorHelper.Date(dataCreditoStr).AddDays(3.0).ToString("dd/MM/yyyy");
										}
									}
									catch (Exception)
									{
										dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
									}
									titulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(linha, 108, 2)));
									titulos.DataCredito = new DateTime?(ConversorHelper.Date(dataCreditoStr));
									// The payment date comes from the occurrence field at offset
									// 110 and is not normalised or defaulted the way the credit
									// date is.
									titulos.DataPagamentoBoleto = new DateTime?(ConversorHelper.Date(dataPagStr));
									titulos.DataTarifa = new DateTime?(ConversorHelper.Date(dataCreditoStr));
									titulos.Valor = 0m;
									titulos.Baixa = true;
									listaTitulos.Add(titulos);
								}
							}
						}
					}
				}
			}
			result = listaTitulos;
			return result;
		}

		/// <summary>
		/// Maps occurrence 6, 15 or 17 to its label. Any other code gives an empty string.
		/// </summary>
		private string RetornaTipoRetorno(int codTipoRetorno)
		{
			string result;
			switch (codTipoRetorno)
			{
				case 6:
					result = "Liquidação";
					break;
				case 15:
					result = "Pago em Cartório";
					break;
				case 17:
					result = "Liquidação após baixa ou liquidação de título não registrado";
					break;
				default:
					result = string.Empty;
					break;
			}
			return result;
		}
	}
}
