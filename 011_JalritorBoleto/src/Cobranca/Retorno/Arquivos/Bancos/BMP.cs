/*
 * Reads a CNAB 400 bank return file from FiltrosParamentros.DiretorioArquivo. It builds one
 * MV_Titulos for each 400-character line whose first character is 1, and Carregar returns that
 * list. Each line is decoded in one step, with amounts in cents and dates as ddMMyy. Lines whose
 * occurrence code is 06 and passes the liquidation filter also get a credit date, a paid value and
 * the Baixa flag. CarregarRetornoTarifa reads the file with segment T/U offsets in two passes. It
 * collects written-off nosso número values first, then builds fee-only titles from the remaining
 * pairs.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class BMP : BancosBase
    {
        #region Cobranca

        public override List<MV_Titulos> Carregar()
        {
            return CarregarRetornoBoleto();
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> _Titulos = new List<MV_Titulos>();
            string strDados = string.Empty;
            decimal valorpago = 0.00M;
            string dataCredito = string.Empty;
            MV_Titulos _Titulo;

            // Passes null for the 240 list and "06" as the third argument; CodigosLiquidacao400 of
            // the result is the filter used below.
            MV_CodigosLiquidacao codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, null, new List<string>() { "06" });

            using (StreamReader sr = new System.IO.StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // CanRead stays true while the reader is open, so the loop ends when ReadLine
                // returns null.
                while (sr.BaseStream.CanRead)
                {
                    strDados = sr.ReadLine();

                    if (strDados == null)
                    {
                        break;
                    }

                    // NUL characters are removed before the length check, so a line padded with
                    // them can still measure exactly 400.
                    strDados = strDados.Replace(Convert.ToChar(0).ToString(), "");

                    if (strDados.Length == 400)
                    {
                        // Only record type 1 is decoded; lines with any other record type are
                        // skipped.
                        if (ConversorHelper.Int(TextoHelper.Substring(strDados, 0, 1)) == 1)
                        {
                            #region Registro 1

                            /// Tipo 1 para transacao envio                            
                            _Titulo = new MV_Titulos();

                            // The occurrence code at offset 108 drives the later branches: 06
                            // settles the title, and 28 moves the received amount into Valor.
                            _Titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(strDados, 108, 2);
                            _Titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(strDados, 318, 2);
                            _Titulo.Layout = Layout.CNAB_400;
                            _Titulo.Numero = TextoHelper.Substring(strDados, 116, 10).Trim();
                            _Titulo.NossoNumero = TextoHelper.Substring(strDados, 70, 12).Trim();

                            /// Valor
                            _Titulo.Valor = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 152, 13)) / 100);
                            // The due date is ddMMyy rebuilt as dd/MM/yy with a two-digit year,
                            // unlike the credit date below, which gets "20" put before its year.
                            _Titulo.DataVencimento = ConversorHelper.Date(TextoHelper.Substring(strDados, 146, 2) + "/" + TextoHelper.Substring(strDados, 148, 2) + "/" + TextoHelper.Substring(strDados, 150, 2));

                            // Amounts are 13-digit cent values: "0000000012345" becomes 12345 /
                            // 100 = 123.45.
                            _Titulo.ValorRecebido = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 253, 13)) / 100);
                            _Titulo.Juros = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 266, 13)) / 100);
                            _Titulo.Multa = 0.00M;
                            _Titulo.Desconto = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 240, 13)) / 100);
                            _Titulo.DataPagamento = ConversorHelper.Date(TextoHelper.Substring(strDados, 110, 2) + "/" + TextoHelper.Substring(strDados, 112, 2) + "/" + TextoHelper.Substring(strDados, 114, 2));

                            // The occurrence date is copied before DataPagamento is cleared for
                            // codes other than 06, so the title keeps the date of its movement.
                            _Titulo.DataOcorrencia = _Titulo.DataPagamento;

                            /// Somente se for Liquidacao o boleto esta pago
                            if (TextoHelper.Substring(strDados, 108, 2) != "06")
                                _Titulo.DataPagamento = null;

                            /// Se a ocorrencia for 28 o Debito de tarifa é o valor Recebido
                            if (TextoHelper.Substring(strDados, 108, 2) == "28")
                            {
                                _Titulo.Valor = _Titulo.ValorRecebido;
                                _Titulo.ValorRecebido = 0.00M;
                            }
                            // Every detail line is added before the filter check; the block below
                            // only adds data to the same title.
                            _Titulos.Add(_Titulo);
                            #endregion

                            // Variavel Responsavel por trazer apenas os registro Selecioandos no Filtro do Arquivo.
                            if (codigosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(strDados, 108, 2)))
                            {
                                #region Liquidacao

                                // Among the filtered codes, only 06 gets settlement data; other
                                // selected codes keep just the basic fields.
                                if (TextoHelper.Substring(strDados, 108, 2) == "06")
                                {
                                    /// posição do 254 a 266 Valor do credito
                                    valorpago = ConversorHelper.Decimal(TextoHelper.Substring(strDados, 253, 13));

                                    // se o valor for diferente de zero o valor deve ser dividido por 100 para trazer o valor decimal.
                                    if (valorpago > 0.00M)
                                        valorpago = valorpago / 100;

                                    //posição do 296 a 301 a data de credito, atras o totalizador de tarifas do banco
                                    dataCredito = TextoHelper.Substring(strDados, 295, 2) + "/" + TextoHelper.Substring(strDados, 297, 2) + "/20" + TextoHelper.Substring(strDados, 299, 2);

                                    // caso não tenha a Data de credito vem com zeros
                                    if (dataCredito == "00/00/2000" | dataCredito == "  /  /20  ")
                                    {
                                        // posição do 111 a 116 Data efetiva da entrada (OCORRENCIA)
                                        dataCredito = TextoHelper.Substring(strDados, 110, 2) + "/" + TextoHelper.Substring(strDados, 112, 2) + "/20" + TextoHelper.Substring(strDados, 114, 2);
                                    }

                                    // A zero or blank credit date first falls back to the
                                    // occurrence date at offset 110. A value that converts to
                                    // DateTime.MinValue, or whose conversion throws, becomes
                                    // today. A valid one is rewritten as dd/MM/yyyy.
                                    try
                                    {
                                        DateTime dtPg = ConversorHelper.Date(dataCredito);
                                        if (dtPg == DateTime.MinValue)
                                            dataCredito = DateTime.Now.ToString("dd/MM/yyyy");
                                        else
                                            dataCredito = dtPg.ToString("dd/MM/yyyy");
                                    }
                                    catch (Exception)
                                    {
                                        dataCredito = DateTime.Now.ToString("dd/MM/yyyy");
                                    }                                                                    

                                    _Titulo.TipoRetorno = ConversorHelper.Int(TextoHelper.Substring(strDados, 108, 2)) == 6 ? "Liquidação Normal" : string.Empty;
                                    // DataPagamentoBoleto takes the occurrence date and uses the
                                    // credit date only when the occurrence date converts to
                                    // DateTime.MinValue.
                                    _Titulo.DataCredito = ConversorHelper.Date(dataCredito);

                                    // Verifica se o retorno tem Data de Ocorrencia
                                    if (ConversorHelper.Date(_Titulo.DataOcorrencia) == DateTime.MinValue)
                                        _Titulo.DataPagamentoBoleto = ConversorHelper.Date(dataCredito);
                                    else
                                        _Titulo.DataPagamentoBoleto = ConversorHelper.Date(_Titulo.DataOcorrencia);

                                    // The fee date here follows the credit date, not the
                                    // occurrence date.
                                    _Titulo.DataTarifa = ConversorHelper.Date(dataCredito);
                                    _Titulo.ValorPago = valorpago;
                                    // Baixa is set only for code 06 lines that passed the filter.
                                    _Titulo.Baixa = true;
                                }
                                #endregion
                            }
                        }
                    }
                }
            }
            return _Titulos;
        }

        /// <summary>
        /// Retorna as Tarifas do boleto
        /// </summary>
        /// <returns></returns>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            // Uses segment T/U offsets: the segment letter at 13, the occurrence code at 15, and
            // the nosso número as 20 characters from 37.
            List<MV_Titulos> _Titles = new List<MV_Titulos>();
            string strDados = string.Empty;
            string NossoNumeroUpload = string.Empty;
            string NumeroUpload = string.Empty;
            string Date = string.Empty;
            string Ocorrencia = string.Empty;
            decimal ValorTarifa = 0.00M;
            string dt = string.Empty;
            List<string> lstNossoNumero = new List<string>();
            // True while the current T line belongs to a written-off title; every following non-T
            // line is skipped until the next T line.
            bool Tarifa = false;

            // First pass: collects the nosso número of each T line whose code is in
            // Arquivos.CodigosMovimentoBaixa().
            using (StreamReader sr = new System.IO.StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    strDados = sr.ReadLine();

                    if (strDados == null)
                    {
                        break;
                    }

                    if (TextoHelper.Substring(strDados, 13, 1) == "T")
                    {
                        if (Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(strDados, 15, 2)))
                        {
                            NossoNumeroUpload = TextoHelper.Substring(strDados, 37, 20).Trim();
                            lstNossoNumero.Add(NossoNumeroUpload);
                            NossoNumeroUpload = string.Empty;
                        }
                    }
                }
            }

            // Second pass: builds a fee title for each T/U pair not in the written-off list, or
            // for any pair whose T occurrence is 28.
            using (StreamReader sr = new System.IO.StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    strDados = sr.ReadLine();

                    if (strDados == null)
                    {
                        break;
                    }

                    // P/ CAPTURAR A DATA DA GERAÇÃO DO ARQUIVO DE RETORNO
                    if (TextoHelper.Substring(strDados, 7, 1) == "0")
                    {
                        // A line with "0" at offset 7 supplies the fallback date from offset 143,
                        // or empty when that field is zeros or blanks.
                        string dtTmp = TextoHelper.Substring(strDados, 143, 2) + "/" + TextoHelper.Substring(strDados, 145, 2) + "/" + TextoHelper.Substring(strDados, 147, 4);
                        if (dtTmp != "00/00/0000" && dtTmp != "  /  /    ")
                            Date = dtTmp;
                        else
                            Date = string.Empty;
                    }

                    Ocorrencia = TextoHelper.Substring(strDados, 15, 2);
                    if (TextoHelper.Substring(strDados, 13, 1) == "T")
                    {
                        NossoNumeroUpload = TextoHelper.Substring(strDados, 37, 20).Trim();
                        if (!lstNossoNumero.Contains(NossoNumeroUpload) || Ocorrencia == "28")
                        {
                            NumeroUpload = TextoHelper.Substring(strDados, 58, 15).Trim();
                            // Kept in raw cents until the U amount is added.
                            ValorTarifa = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 198, 15)));
                            //Variavel Tarifa, caso seja diferente de true deve subir o Upload - Obs. Não é tarifa.
                            Tarifa = false;
                        }
                        else
                        {
                            Tarifa = true;
                        }
                    }
                    else
                    {
                        if (TextoHelper.Substring(strDados, 13, 1) == "U" && Tarifa == false)
                        {
                            // The occurrence date falls back first to the header date and then to
                            // today.
                            dt = TextoHelper.Substring(strDados, 137, 2) + "/" + TextoHelper.Substring(strDados, 139, 2) + "/" + TextoHelper.Substring(strDados, 141, 4);
                            // The single | evaluates both comparisons but gives the same result as
                            // ||.
                            if (dt == "00/00/0000" | dt == "  /  /    ")
                                dt = string.Empty;

                            if (dt == "") dt = Date;
                            if (dt == "") dt = DateTime.Now.ToString("dd/MM/yyyy");

                            ValorTarifa += (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 107, 15)));
                        }
                        if (ValorTarifa == 0.00M || Tarifa == true)
                            continue;

                        // Example: T fee 250 plus U amount 100 totals 350, which becomes 3.50.
                        ValorTarifa = ValorTarifa / 100;
                        #region Registro U

                        // DataTarifa parses dt from the most recent U line.
                        MV_Titulos _Titulo = new MV_Titulos { Tarifa = true, Numero = NumeroUpload, NossoNumero = NossoNumeroUpload, ValorTarifa = ValorTarifa, DataTarifa = ConversorHelper.Date(dt) };
                        _Titles.Add(_Titulo);
                        #endregion

                        // Reset so later non-T lines find a zero total and emit nothing until the
                        // next T line.
                        NossoNumeroUpload = string.Empty;
                        NumeroUpload = string.Empty;
                        ValorTarifa = 0.00M;
                    }
                }
            }

            return _Titles;
        }

        #endregion
    }
}
