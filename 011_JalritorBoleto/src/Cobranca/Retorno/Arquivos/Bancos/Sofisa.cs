/*
 * Reads a CNAB 240 return file for title, payment and fee data, and returns the boleto records
 * followed by the fee records. CarregarRetornoBoleto pairs each T segment line with the U line
 * after it into one MV_Titulos. It also fills baixa fields when the return code passes a
 * liquidation filter. CarregarRetornoTarifa reads the file twice: first to list titles with a
 * baixa movement code, then to emit one fee record per remaining title. Each method opens
 * FiltrosParamentros.DiretorioArquivo itself, so the file is read three times in all.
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
    public class Sofisa : BancosBase
    {
        /// <summary>
        /// Boleto records come first in the list, then the fee records, which carry Tarifa = true.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();

            lstTitulos.AddRange(CarregarRetornoBoleto());
            lstTitulos.AddRange(CarregarRetornoTarifa());

            return lstTitulos;
        }

        /// <summary>
        /// Builds one MV_Titulos per U line, filled from the most recent T line before it; a U line
        /// that comes before any T line writes into the empty object created here.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();
            MV_Titulos titulos = new MV_Titulos();

            string ln = string.Empty;
            decimal vlrTarifa = 0;
            decimal vlrPago = 0;
            string dtaCredito = string.Empty;
            DateTime? dtaTarifa = null;
            // Codes 06 and 17 go in the second argument and null in the third; only the
            // CodigosLiquidacao240 list of the result is read below.
            Entidades.MV_CodigosLiquidacao lstCodigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string> { "06", "17" }, null);

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // CanRead stays true while the reader is open, so the loop ends through the null
                // check on ReadLine at end of file.
                while (sr.BaseStream.CanRead)
                {
                    ln = sr.ReadLine();

                    //Processa o arquivo linha a linha:
                    if(ln == null) { break; }

                    //Carrega os registros de títulos:
                    if (TextoHelper.Substring(ln, 13, 1) == "T")
                    {
                        // Column 13 holds the segment letter; a T line starts a new title object.
                        titulos = new MV_Titulos();
                        titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(ln, 15, 2);
                        titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(ln, 213, 2);
                        titulos.Layout = Layout.CNAB_240;
                        titulos.Numero = TextoHelper.Substring(ln, 58, 15).Trim();
                        titulos.Cliente = TextoHelper.Substring(ln, 148, 40).Trim();
                        // Amounts carry two implied decimals: a field of 000000000012345 becomes
                        // 12345 / 100 = 123.45.
                        titulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(ln, 81, 15)) / 100;
                        // Day, month and four-digit year sit in columns 73..80 and are joined as
                        // dd/MM/yyyy before conversion.
                        titulos.DataVencimento = ConversorHelper.Date(
                                                    TextoHelper.Substring(ln, 73, 2) + "/" +
                                                    TextoHelper.Substring(ln, 75, 2) + "/" +
                                                    TextoHelper.Substring(ln, 77, 4));
                        // The fee is held in a local until the following U line copies it onto the
                        // title.
                        vlrTarifa = (ConversorHelper.Decimal(TextoHelper.Substring(ln, 198, 15)) / 100);
                    }

                    //Carrega os registros de detalhe do pagamento:
                    if (TextoHelper.Substring(ln, 13, 1) == "U")
                    {
                        titulos.ValorRecebido = ConversorHelper.Decimal(TextoHelper.Substring(ln, 77, 15)) / 100;
                        titulos.Juros = ConversorHelper.Decimal(TextoHelper.Substring(ln, 17, 15)) / 100;
                        // Multa is not read from the line; it is fixed at zero.
                        titulos.Multa = 0;
                        titulos.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(ln, 32, 15)) / 100;
                        titulos.DataPagamento = ConversorHelper.Date(
                                                    TextoHelper.Substring(ln, 145, 2) + "/" +
                                                    TextoHelper.Substring(ln, 147, 2) + "/" +
                                                    TextoHelper.Substring(ln, 149, 4));

                        // The occurrence date is read from columns 137..144, a different field
                        // from the payment date at 145..152.
                        titulos.DataOcorrencia = ConversorHelper.Date(
                                                    TextoHelper.Substring(ln, 137, 2) + "/" +
                                                    TextoHelper.Substring(ln, 139, 2) + "/" +
                                                    TextoHelper.Substring(ln, 141, 4));

                        // For this bank NossoNumero is taken from the U line, columns 213..232.
                        titulos.NossoNumero = TextoHelper.Substring(ln, 213, 20).Trim();

                        // Only return codes 6 and 17 keep a payment date. The integer comparison
                        // lets a field of 06 match 6.
                        if (ConversorHelper.Int(TextoHelper.Substring(ln, 15, 2)) != 06 && ConversorHelper.Int(TextoHelper.Substring(ln, 15, 2)) != 17)
                            titulos.DataPagamento = null;

                        titulos.ValorTarifa = vlrTarifa;
                        lstTitulos.Add(titulos);
                    }

                    //Carregar registros pela baixa:
                    if (TextoHelper.Substring(ln, 13, 1) != "T" && TextoHelper.Substring(ln, 13, 1) != "U") { continue; }

                    //Carrego somente registro com Desconto, Protestados, Liquidados, Abatimentos. E esses filtrados pelo usuário:
                    if (lstCodigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(ln, 15, 2).PadLeft(2, '0')) == false) { continue; }

                    // T lines can pass the filter but carry no baixa data, so the fields below are
                    // set only while handling a U line.
                    if (TextoHelper.Substring(ln, 13, 1) == "T") { continue; }
                    if (TextoHelper.Substring(ln, 13, 1) == "U")
                    {
                        // The paid value repeats the ValorRecebido field (77..91) and is divided
                        // by 100 only when positive.
                        vlrPago = ConversorHelper.Decimal(TextoHelper.Substring(ln, 77, 15));
                        if (vlrPago > 0) vlrPago /= 100;
                        dtaCredito = TextoHelper.Substring(ln, 145, 2) + "/" + TextoHelper.Substring(ln, 147, 2) + "/" + TextoHelper.Substring(ln, 149, 4);
                        // A zeroed or blank credit date is replaced with today's date in
                        // dd/MM/yyyy, so a date string is always present.
                        if (dtaCredito == "00/00/0000" || dtaCredito == "  /  /    ")
                        {
                            dtaCredito = DateTime.Now.ToString("dd/MM/yyyy");
                        }
                        dtaTarifa = ConversorHelper.Date(TextoHelper.Substring(ln, 137, 2) + "/" + TextoHelper.Substring(ln, 139, 2) + "/" + TextoHelper.Substring(ln, 141, 4));
                        // Suppose the occurrence date yields DateTime.MinValue and the credit
                        // field holds 15032024; DataTarifa then becomes 15/03/2024.
                        if (dtaTarifa == DateTime.MinValue) dtaTarifa = ConversorHelper.Date(dtaCredito);
                    }
                    // Codes that pass the filter but are neither 6 nor 17 get an empty
                    // TipoRetorno.
                    titulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(ln, 15, 2)));
                    titulos.DataCredito = ConversorHelper.Date(dtaCredito);
                    titulos.DataPagamentoBoleto = dtaTarifa;
                    titulos.DataTarifa = dtaTarifa;
                    titulos.ValorPago = vlrPago;
                    titulos.Baixa = true;
                }
            }

            return lstTitulos;
        }

        /// <summary>
        /// First pass lists the NossoNumero of T lines with a baixa movement code; second pass sums
        /// each kept title's T and U fees into one record.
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

            // Titles whose NossoNumero lands here are skipped in the second pass unless their T
            // line has return code 28.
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
                        // Here NossoNumero is read from T line columns 37..56, not from the U line
                        // as in CarregarRetornoBoleto.
                        nossoNumero = TextoHelper.Substring(ln, 37, 20).Trim();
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

                    // A 0 at column 7 marks the file header; its date at 143..150 becomes
                    // dataBaixa, the fallback fee date.
                    if (TextoHelper.Substring(ln, 7, 1) == "0")
                    {
                        var _Data = TextoHelper.Substring(ln, 143, 2) + "/" + TextoHelper.Substring(ln, 145, 2) + "/" + TextoHelper.Substring(ln, 147, 4);
                        if (_Data != "00/00/0000" && _Data != "  /  /    ")
                            dataBaixa = _Data;
                        else dataBaixa = string.Empty;
                    }

                    OcorrenciaCodigoRetorno = TextoHelper.Substring(ln, 15, 2);

                    //Carrega os registros de títulos:
                    if (TextoHelper.Substring(ln, 13, 1) == "T")
                    {
                        nossoNumero = TextoHelper.Substring(ln, 37, 20).Trim();
                        // Kept when not listed in pass one or when the code is 28. For example, a
                        // listed 12345 is skipped under code 02 but kept under code 28.
                        if(!lstRegistrosErrados.Contains(nossoNumero) || OcorrenciaCodigoRetorno == "28")
                        {
                            numero = TextoHelper.Substring(ln, 58, 15).Trim();
                            // The T line fee stays in raw units; the U line value is added and the
                            // sum is divided by 100 once, at emission.
                            valorTarifa = ConversorHelper.Decimal(TextoHelper.Substring(ln, 198, 15));
                            IgnorarTitulo = false;
                        } else
                        {
                            // The flag holds until the next T line, so the U line that follows
                            // adds nothing and emits no record.
                            IgnorarTitulo = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(ln, 13, 1) == "U")
                        {
                            if(!IgnorarTitulo)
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

                        // This check runs for every non-T line, not only U lines; once valorTarifa
                        // is reset after emission, later lines emit nothing until another kept T
                        // line sets a fee.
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

        /// <summary>
        /// Any code other than 6 or 17 gives an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch(codTipoRetorno)
            {
                case 06: return "Liquidação";
                case 17: return "Liquidação após baixa ou liquidação título não registrado";
            }

            return string.Empty;
        }
    }
}
