/*
 * Reads a CNAB 240 return file for title, payment and fee data, and returns the boleto records
 * followed by the fee records. CarregarRetornoBoleto joins each T segment line with the U line
 * after it. It adds baixa fields on U lines whose return code passes a filter built from 06, 09
 * and 01. CarregarRetornoTarifa reads the file twice: first to list the NossoNumero of titles with
 * a baixa movement code, then to emit one fee record per remaining title from the T and U fee
 * fields. Both methods open FiltrosParamentros.DiretorioArquivo on their own.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

using Evvavex.Util;

using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Unicred : BancosBase
    {
        /// <summary>
        /// Fee records come after boleto records and carry Tarifa = true.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();

            lstTitulos.AddRange(CarregarRetornoBoleto());
            lstTitulos.AddRange(CarregarRetornoTarifa());

            return lstTitulos;
        }

        /// <summary>
        /// Builds one MV_Titulos per U line, completing the object created at the last T line; a U
        /// line before any T line writes into the empty object created here.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();
            MV_Titulos titulos = new MV_Titulos();

            string ln = string.Empty;
            decimal vlrTarifa = 0;
            decimal vlrPago = 0;
            string dtaCredito = string.Empty;
            // Codes 06, 09 and 01 go in the second argument; only CodigosLiquidacao240 is read
            // from the result.
            Entidades.MV_CodigosLiquidacao lstCodigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string> { "06", "09", "01" }, null);

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // CanRead stays true while the reader is open; the loop ends through the null
                // check on ReadLine.
                while(sr.BaseStream.CanRead)
                {
                    ln = sr.ReadLine();

                    //Processa o arquivo linha a linha:
                    if(ln == null) { break; }

                    //Carrega os registros de títulos:
                    if(TextoHelper.Substring(ln, 13, 1) == "T")
                    {
                        titulos = new MV_Titulos();
                        titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(ln, 15, 2);
                        // The motive code is three characters here (213..215).
                        titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(ln, 213, 3);
                        titulos.Layout = Layout.CNAB_240;
                        titulos.Numero = TextoHelper.Substring(ln, 58, 15).Trim();
                        // For this bank NossoNumero comes from the T line, columns 46..56.
                        titulos.NossoNumero = TextoHelper.Substring(ln, 46, 11).Trim();
                        // Two implied decimals: 000000000012345 becomes 123.45.
                        titulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(ln, 81, 15)) / 100;
                        titulos.DataVencimento = ConversorHelper.Date(
                                                    TextoHelper.Substring(ln, 73, 2) + "/" +
                                                    TextoHelper.Substring(ln, 75, 2) + "/" +
                                                    TextoHelper.Substring(ln, 77, 4));
                        // The T line fee is held until the matching U line copies it onto the
                        // title.
                        vlrTarifa = (ConversorHelper.Decimal(TextoHelper.Substring(ln, 198, 15)) / 100);
                    }

                    //Carrega os registros de detalhe do pagamento:
                    if(TextoHelper.Substring(ln, 13, 1) == "U")
                    {
                        titulos.ValorRecebido = ConversorHelper.Decimal(TextoHelper.Substring(ln, 77, 15)) / 100;
                        titulos.Juros = ConversorHelper.Decimal(TextoHelper.Substring(ln, 17, 15)) / 100;
                        // Multa is fixed at zero, not read from the line.
                        titulos.Multa = 0;
                        titulos.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(ln, 32, 15)) / 100;
                        // The payment date is read from 137..144, which also serves as the
                        // occurrence date.
                        titulos.DataPagamento = ConversorHelper.Date(
                                                    TextoHelper.Substring(ln, 137, 2) + "/" +
                                                    TextoHelper.Substring(ln, 139, 2) + "/" +
                                                    TextoHelper.Substring(ln, 141, 4));
                        // Copied before the code check below, so DataOcorrencia keeps the date
                        // even when DataPagamento is cleared.
                        titulos.DataOcorrencia = titulos.DataPagamento;

                        // Only codes 06 and 09 keep DataPagamento.
                        if (TextoHelper.Substring(ln, 15, 2) != "06" && TextoHelper.Substring(ln, 15, 2) != "09")
                            titulos.DataPagamento = null;

                        titulos.ValorTarifa = vlrTarifa;
                        lstTitulos.Add(titulos);
                    }

                    //Carregar registros pela baixa:
                    if (TextoHelper.Substring(ln, 13, 1) != "T" && TextoHelper.Substring(ln, 13, 1) != "U") { continue; }

                    //Carrego somente registro com Desconto, Protestados, Liquidados, Abatimentos. E esses filtrados pelo usuário:
                    if (lstCodigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(ln, 15, 2)) == false) { continue; }

                    // T lines can pass the filter but carry no baixa data, so the code below runs
                    // only for U lines.
                    if (TextoHelper.Substring(ln, 13, 1) == "T") { continue; }
                    if (TextoHelper.Substring(ln, 13, 1) == "U")
                    {
                        // The paid value repeats the ValorRecebido field (77..91).
                        vlrPago = ConversorHelper.Decimal(TextoHelper.Substring(ln, 77, 15));
                        if(vlrPago > 0) vlrPago /= 100;
                        // The credit date comes from 145..152; a zeroed or blank field becomes
                        // today's date.
                        dtaCredito = TextoHelper.Substring(ln, 145, 2) + "/" + TextoHelper.Substring(ln, 147, 2) + "/" + TextoHelper.Substring(ln, 149, 4);
                        if (dtaCredito == "00/00/0000" || dtaCredito == "  /  /    ") dtaCredito = DateTime.Now.ToString("dd/MM/yyyy");
                    }
                    // Codes 1 and 6 give Liquidação, 9 gives Baixa, and any other code gives an
                    // empty string.
                    titulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(ln, 15, 2)));
                    titulos.DataCredito = ConversorHelper.Date(dtaCredito);
                    // Prefers the occurrence date; when it converts to DateTime.MinValue, the
                    // credit date is used.
                    if(ConversorHelper.Date(titulos.DataOcorrencia) == DateTime.MinValue)
                         titulos.DataPagamentoBoleto = ConversorHelper.Date(dtaCredito);
                    else titulos.DataPagamentoBoleto = ConversorHelper.Date(titulos.DataOcorrencia);
                    titulos.DataTarifa = ConversorHelper.Date(dtaCredito);
                    titulos.ValorPago = vlrPago;
                    titulos.Baixa = true;
                }
            }

            return lstTitulos;
        }

        /// <summary>
        /// First pass lists titles with a baixa movement; second pass sums each kept title's T and
        /// U fees and emits one record for it.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> lstTarifa = new List<MV_Titulos>();

            string ln = string.Empty;
            string nossoNumero = string.Empty;
            string numero = string.Empty;
            string dataBaixa = string.Empty;
            string OcorrenciaCodigoRetorno = string.Empty;
            decimal valorTarifa = 0;
            string dataTarifa = string.Empty;

            // NossoNumero values from pass one; these titles are skipped in pass two unless their
            // T line has code 28.
            List<string> lstRegistrosErrados = new List<string>();
            bool IgnorarTitulo = false;

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    ln = sr.ReadLine();

                    //Processa o arquivo linha a linha:
                    if (ln == null) { break; }

                    //Carrega os registros de títulos:
                    if (TextoHelper.Substring(ln, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(ln, 15, 2)))
                    {
                        // The same columns 46..56 as in pass two, so the Contains check compares
                        // like values.
                        nossoNumero = TextoHelper.Substring(ln, 46, 11).Trim();
                        lstRegistrosErrados.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                }
            }

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    ln = sr.ReadLine();

                    //Processa o arquivo linha a linha:
                    if (ln == null) { break; }

                    // A 0 at column 7 marks the file header; its date at 143..150 becomes the fee
                    // date fallback.
                    if (TextoHelper.Substring(ln, 7, 1) == "0")
                    {
                        var _Data = TextoHelper.Substring(ln, 143, 2) + "/" + TextoHelper.Substring(ln, 145, 2) + "/" + TextoHelper.Substring(ln, 147, 4);
                        if (_Data != "00/00/0000" && _Data != "  /  /    ")
                            dataBaixa = _Data;
                        else dataBaixa = string.Empty;
                    }

                    // Read on every line but used only when the line is a T segment.
                    OcorrenciaCodigoRetorno = TextoHelper.Substring(ln, 15, 2);

                    //Carrega os registros de títulos:
                    if (TextoHelper.Substring(ln, 13, 1) == "T")
                    {
                        nossoNumero = TextoHelper.Substring(ln, 46, 11).Trim();
                        // Kept when not listed in pass one or when the code is 28. For example, a
                        // listed 12345 is skipped under code 02 but kept under code 28.
                        if (!lstRegistrosErrados.Contains(nossoNumero) || OcorrenciaCodigoRetorno == "28")
                        {
                            numero = TextoHelper.Substring(ln, 58, 15).Trim();
                            // The fee stays in raw units here; it is divided by 100 once, after
                            // the U value is added.
                            valorTarifa = ConversorHelper.Decimal(TextoHelper.Substring(ln, 198, 15));
                            IgnorarTitulo = false;
                        }
                        else
                        {
                            // The flag holds until the next T line, so the following U line adds
                            // nothing and emits no record.
                            IgnorarTitulo = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(ln, 13, 1) == "U")
                        {
                            if (!IgnorarTitulo)
                            {
                                //Se caso estiver em branco a data da tarifa, vamos populá-lo com a data do cabeçalho do arquivo ou com a data atual.
                                string dtTarifa = TextoHelper.Substring(ln, 137, 2) + "/" + TextoHelper.Substring(ln, 139, 2) + "/" + TextoHelper.Substring(ln, 141, 4);
                                if (dtTarifa == "00/00/0000" || dtTarifa == "  /  /    ")
                                    dataTarifa = string.Empty;
                                else dataTarifa = dtTarifa;

                                // Fallback order for the fee date: the U line's own date, then the
                                // header date, then today.
                                if (dataTarifa == "")
                                    dataTarifa = dataBaixa;
                                if (dataTarifa == "")
                                    dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                                // The U line fee at 107..121 is added in raw units, e.g. 250 + 100
                                // = 350, emitted as 3.50.
                                valorTarifa = valorTarifa + ConversorHelper.Decimal(TextoHelper.Substring(ln, 107, 15));
                            }
                        }

                        // This check runs for every non-T line; once valorTarifa is reset after
                        // emission, later lines emit nothing until another kept T line sets a fee.
                        if (valorTarifa == 0 | IgnorarTitulo) { continue; }
                        valorTarifa /= 100;

                        lstTarifa.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = numero,
                            NossoNumero = nossoNumero,
                            ValorTarifa = valorTarifa,
                            DataTarifa = ConversorHelper.Date(dataTarifa)
                        });

                        //Inicializo as variaveis novamente.
                        nossoNumero = string.Empty;
                        numero = string.Empty;
                        // Without this reset the next non-T line would emit the same fee again.
                        valorTarifa = 0;
                    }
                }
            }

            return lstTarifa;
        }

        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch(codTipoRetorno)
            {
                // Case 1 falls through to case 6, so both return the same text.
                case 1:
                case 6: return "Liquidação";
                case 9: return "Baixa";
            }

            return string.Empty;
        }
    }
}
