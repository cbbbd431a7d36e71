/*
 * Reads a CNAB 240 return file in which each title spans a T segment followed by a U segment, and
 * returns both settlement entries and separate fee entries. Carregar lists everything from
 * CarregarRetornoBoleto first, then everything from CarregarRetornoTarifa. Both read the same file
 * from BancosBase.FiltrosParamentros.DiretorioArquivo, and CarregarRetornoTarifa reads it twice.
 * TipoNossoNumero in the same shared filters decides which field holds the nosso número, so both
 * methods pick the same identifier for the same line.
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

    public class CaixaFederal : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> listaTitulos = new List<MV_Titulos>();
            listaTitulos.AddRange(CarregarRetornoBoleto());
            listaTitulos.AddRange(CarregarRetornoTarifa());
            return listaTitulos;
        }

        /// <summary>
        /// Builds titles from T/U segment pairs. The T segment creates the object and the U segment
        /// completes it and adds it to the list, so a U is expected right after its T. A U with no
        /// preceding T fills the initial empty object.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> result;
            List<MV_Titulos> listaTitulos = new List<MV_Titulos>();
            MV_Titulos titulos = new MV_Titulos();
            string linha = string.Empty;
            decimal tarifa = default(decimal);
            decimal valorPago = default(decimal);
            string dataCreditoStr = string.Empty;
            // Passes the codes 06 and 17 together with the configured codes. Only
            // CodigosLiquidacao240 of the result is checked below.
            MV_CodigosLiquidacao codigosLiquidacao = Jalritor.Boleto.Cobranca.Retorno.Arquivos.Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, new System.Collections.Generic.List<string>
            {
                "06",
                "17"
            }, null);
            using (StreamReader streamReader = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }
                    // The segment letter sits at offset 13. Every other record type, such as
                    // headers and trailers, is ignored.
                    if (TextoHelper.Substring(linha, 13, 1) == "T" || TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        if (TextoHelper.Substring(linha, 13, 1) == "T")
                        {
                            titulos = new MV_Titulos();
                            titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2);
                            titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 213, 2);
                            titulos.Layout = Layout.CNAB_240;
                            titulos.Numero = TextoHelper.Substring(linha, 58, 11).Trim();
                            // When TipoNossoNumero is 16, the 25-character field at offset 105 is
                            // read; otherwise the 20-character field at 37.
                            if (BancosBase.FiltrosParamentros.TipoNossoNumero == 16)
                            {
                                titulos.NossoNumero = TextoHelper.Substring(linha, 105, 25).Trim();
                            }
                            else
                            {
                                titulos.NossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                            }
                            titulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(linha, 81, 15)) / 100m;
                            // Dates in this layout have four-digit years, read as dd/MM/yyyy.
                            titulos.DataVencimento = new DateTime?(ConversorHelper.Date(TextoHelper.Substring(linha, 73, 2) + "/" + TextoHelper.Substring(linha, 75, 2) + "/" + TextoHelper.Substring(linha, 77, 4)));
                            // The fee is read from the T segment and held in a local variable
                            // until the matching U segment is stored.
                            tarifa = ConversorHelper.Decimal(TextoHelper.Substring(linha, 198, 15)) / 100m;
                        }
                        if (TextoHelper.Substring(linha, 13, 1) == "U")
                        {
                            titulos.ValorRecebido = ConversorHelper.Decimal(TextoHelper.Substring(linha, 77, 15)) / 100m;
                            titulos.Juros = ConversorHelper.Decimal(TextoHelper.Substring(linha, 17, 15)) / 100m;
                            titulos.Multa = ConversorHelper.Decimal(TextoHelper.Substring(linha, 17, 15)) / 100m;
                            titulos.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(linha, 32, 15)) / 100m;
                            titulos.DataPagamento = new DateTime?(ConversorHelper.Date(TextoHelper.Substring(linha, 145, 2) + "/" + TextoHelper.Substring(linha, 147, 2) + "/" + TextoHelper.Substring(linha, 149, 4)));
                            titulos.DataOcorrencia = titulos.DataPagamento;
                            // When the payment date does not convert (MinValue), the occurrence
                            // date falls back to the date field at offset 137.
                            if (ConversorHelper.Date(titulos.DataOcorrencia) == DateTime.MinValue)
                            {
                                titulos.DataOcorrencia = new DateTime?(ConversorHelper.Date(TextoHelper.Substring(linha, 137, 2) + "/" + TextoHelper.Substring(linha, 139, 2) + "/" + TextoHelper.Substring(linha, 141, 4)));
                            }
                            // DataPagamento is kept only for codes 6 and 17. DataOcorrencia was
                            // copied earlier, so it keeps the value.
                            if (ConversorHelper.Int(TextoHelper.Substring(linha, 15, 2)) != 6 && !(ConversorHelper.Int(TextoHelper.Substring(linha, 15, 2)) == 17))
                            {
                                titulos.DataPagamento = null;
                            }
                            titulos.ValorTarifa = tarifa;
                            listaTitulos.Add(titulos);
                        }

                        // Runs for both T and U lines, but the settlement fields are only written
                        // on the U line. By then the title is already in the list and is updated
                        // in place.
                        if (codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2).PadLeft(2, '0')))
                        {
                            if (TextoHelper.Substring(linha, 13, 1) != "T")
                            {
                                if (TextoHelper.Substring(linha, 13, 1) == "U")
                                {
                                    // Paid value in cents from offset 77, divided only when
                                    // positive. An all-zero credit date becomes today's date.
                                    valorPago = ConversorHelper.Decimal(TextoHelper.Substring(linha, 77, 15));
                                    if (valorPago > 0m)
                                    {
                                        valorPago /= 100m;
                                    }
                                    dataCreditoStr = TextoHelper.Substring(linha, 145, 2) + "/" + TextoHelper.Substring(linha, 147, 2) + "/" + TextoHelper.Substring(linha, 149, 4);
                                    if (dataCreditoStr == "00/00/0000")
                                    {
                                        dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
                                    }
                                }
                                // DataCredito, DataPagamentoBoleto and DataTarifa all take the
                                // same credit date string. dataCreditoStr and valorPago are locals
                                // that carry over from earlier lines.
                                titulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(linha, 15, 2)));
                                titulos.DataCredito = new DateTime?(ConversorHelper.Date(dataCreditoStr));
                                titulos.DataPagamentoBoleto = new DateTime?(ConversorHelper.Date(dataCreditoStr));
                                titulos.DataTarifa = new DateTime?(ConversorHelper.Date(dataCreditoStr));
                                titulos.ValorPago = valorPago;
                                titulos.Baixa = true;
                            }
                        }
                    }
                }
            }
            result = listaTitulos;
            return result;
        }

        /// <summary>
        /// Builds fee-only entries in two passes. The first pass collects the nosso números of T
        /// segments whose movement code is one of the write-off codes from CodigosMovimentoBaixa.
        /// The second pass emits a fee entry for each other T/U pair whose summed fee is nonzero.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> result;
            List<MV_Titulos> listaTitulos = new List<MV_Titulos>();
            string linha = string.Empty;
            string nossoNumero = string.Empty;
            string numero = string.Empty;
            string dataCredito = string.Empty;
            string dataCreditoStr = string.Empty;
            decimal valorTarifa = default(decimal);
            string ocorrencia = string.Empty;
            List<string> ListaNossoNumeros = new List<string>();
            bool pulaLinha = false;
            using (StreamReader streamReader = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        if (Jalritor.Boleto.Cobranca.Retorno.Arquivos.Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                        {
                            if (BancosBase.FiltrosParamentros.TipoNossoNumero == 16)
                            {
                                nossoNumero = TextoHelper.Substring(linha, 105, 25).Trim();
                            }
                            else
                            {
                                nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                            }
                            // Every write-off title is remembered here so that the second pass can
                            // skip its fee. The second pass checks this list with Contains, so a
                            // repeated number makes no difference.
                            ListaNossoNumeros.Add(nossoNumero);
							nossoNumero = string.Empty;
						}
                    }
                }
            }
            using (StreamReader streamReader = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                while (streamReader.BaseStream.CanRead)
                {
                    linha = streamReader.ReadLine();
                    if (linha == null)
                    {
                        break;
                    }
                    // Records with 0 at offset 7 supply a file-level credit date from offset 143.
                    // A zero or blank date clears it, so no stale date is used.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")
                    {
                        string data = TextoHelper.Substring(linha, 143, 2) + "/" + TextoHelper.Substring(linha, 145, 2) + "/" + TextoHelper.Substring(linha, 147, 4);
                        if (data != "00/00/0000" && data != "  /  /    ")
                        {
                            dataCredito = data;
                        }
                        else
                        {
                            dataCredito = string.Empty;
                        }
                    }
                    ocorrencia = TextoHelper.Substring(linha, 15, 2);
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        if (BancosBase.FiltrosParamentros.TipoNossoNumero == 16)
                        {
                            nossoNumero = TextoHelper.Substring(linha, 105, 25).Trim();
                        }
                        else
                        {
                            nossoNumero = TextoHelper.Substring(linha, 37, 20).Trim();
                        }
                        // Titles listed in the first pass are skipped through pulaLinha, except
                        // that occurrence 28 always produces a fee entry.
                        if (!ListaNossoNumeros.Contains(nossoNumero) || ocorrencia == "28")
                        {
                            numero = TextoHelper.Substring(linha, 58, 11).Trim();
                            // The T fee stays in raw cents here and is only divided once the U
                            // amount has been added.
                            valorTarifa = ConversorHelper.Decimal(TextoHelper.Substring(linha, 198, 15));
							pulaLinha = false;
                        }
                        else
                        {
                            pulaLinha = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(linha, 13, 1) == "U" && !pulaLinha)
                        {
                            // Credit date precedence: the U segment's date at offset 137, then the
                            // file-level date, then today.
                            string dataCreditoVerificar = TextoHelper.Substring(linha, 137, 2) + "/" + TextoHelper.Substring(linha, 139, 2) + "/" + TextoHelper.Substring(linha, 141, 4);
                            if (dataCreditoVerificar == "00/00/0000" || dataCreditoVerificar == "  /  /    ")
                            {
                                dataCreditoStr = string.Empty;
                            }
                            else
                            {
                                dataCreditoStr = dataCreditoVerificar;
                            }
                            if (dataCreditoStr == "")
                            {
                                dataCreditoStr = dataCredito;
                            }
                            if (dataCreditoStr == "")
                            {
                                dataCreditoStr = DateTime.Now.ToString("dd/MM/yyyy");
                            }
                            // The fee is the T amount plus the U amount at offset 107, both in
                            // cents. For example, 150 plus 50 gives 200, which is stored as 2.00.
                            valorTarifa += ConversorHelper.Decimal(TextoHelper.Substring(linha, 107, 15));
                        }
                        // Reached for every non-T line, not only U segments. A zero fee or a
                        // skipped title produces no entry, and the accumulated amount is left as
                        // it is.
                        if (valorTarifa == 0m || pulaLinha)
                        {
                            continue;
                        }
                        valorTarifa /= 100m;
                        listaTitulos.Add(new MV_Titulos
                        {
                            Tarifa = true,
                            Numero = numero,
                            NossoNumero = nossoNumero,
                            ValorTarifa = valorTarifa,
                            DataTarifa = new DateTime?(ConversorHelper.Date(dataCreditoStr))
                        });
                        // Clears the identifiers and the accumulated fee so that the next T
                        // segment starts from zero.
                        nossoNumero = string.Empty;
                        numero = string.Empty;
                        valorTarifa = 0m;
                    }
                }
            }
            result = listaTitulos;
            return result;
        }

        /// <summary>
        /// Maps occurrence 6 or 17 to its settlement label. Any other code gives an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            string result;
            switch (codTipoRetorno)
            {
                case 6:
                    result = "Liquidação";
                    break;
                case 17:
                    result = "Liquidação após baixa ou liquidação título não registrado";
                    break;
                default:
                    result = string.Empty;
                    break;
            }
            return result;
        }
    }
}
