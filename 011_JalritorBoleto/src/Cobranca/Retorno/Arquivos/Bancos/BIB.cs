/*
 * Reads a CNAB 240 bank return file and turns its segment T and U lines into MV_Titulos entries.
 * Carregar puts the boleto results first and the fee results after them, and each pass opens the
 * file named in FiltrosParamentros.DiretorioArquivo again on its own. The boleto pass pairs each T
 * line with the U line after it. It carries one title object and the T fee from the first line to
 * the second, and it adds settlement data when the U occurrence code passes the liquidation
 * filter. The fee pass reads the file twice. It first collects written-off nosso número values,
 * then emits fee-only titles for the other T/U pairs.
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
    public class BIB : BancosBase
    {
        #region Cobranca

        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> retorno = new List<MV_Titulos>();

            retorno.AddRange(CarregarRetornoBoleto());
            retorno.AddRange(CarregarRetornoTarifa());

            return retorno;
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> _Titulos = new List<MV_Titulos>();
            // Starts as an empty title, so a U line read before any T line still has an object to
            // fill; each T line replaces it.
            MV_Titulos _Titulo = new MV_Titulos();
            string strDados = string.Empty;
            decimal valorpago = 0.00M;
            // Fee taken from the latest T line and copied onto the title when its U line arrives.
            decimal valortarifa =0.00M;
            string dataCredito = string.Empty;
            DateTime? dataOcorrencia = null;

            // Passes "06" as the second argument and null as the third; CodigosLiquidacao240 of
            // the result decides which U lines reach the settlement block below.
            MV_CodigosLiquidacao codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string>() { "06" }, null);

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // CanRead stays true while the reader is open, so the real exit is ReadLine
                // returning null at end of stream.
                while (sr.BaseStream.CanRead)
                {
                    strDados = sr.ReadLine();

                    if (strDados == null)
                    {
                        break;
                    }

                    // Lines of any other length are ignored entirely; offset 13 is the segment
                    // letter and offset 15 the two-digit occurrence code.
                    if (strDados.Length == 240)
                    {
                        // Amounts are integers in cents, e.g. "000000000012345" becomes 12345 /
                        // 100 = 123.45.
                        if (TextoHelper.Substring(strDados, 13, 1) == "T")
                        {
                            /// Tipo T para transacao envio                            
                            _Titulo = new MV_Titulos();
                            _Titulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(strDados, 15, 2);
                            _Titulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(strDados, 213, 2);
                            _Titulo.Layout = Layout.CNAB_240;
                            _Titulo.Numero = TextoHelper.Substring(strDados, 58, 15).Trim();
                            _Titulo.NossoNumero = TextoHelper.Substring(strDados, 46, 11).Trim();
                            _Titulo.Cliente = TextoHelper.Substring(strDados, 148, 40).Trim();

                            /// Valor
                            _Titulo.Valor = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 81, 15))) / 100;
                            // The due date is rebuilt as dd/MM/yyyy from the day, month and
                            // four-digit year digits starting at offset 73.
                            _Titulo.DataVencimento = ConversorHelper.Date(TextoHelper.Substring(strDados, 73, 2) + "/" + TextoHelper.Substring(strDados, 75, 2) + "/" + TextoHelper.Substring(strDados, 77, 4));
                            
                            /// Tarifa
                            valortarifa = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 198, 15))) / 100;
                        }

                        // A U line completes the title opened by the preceding T line. It is added
                        // to the list here whether or not its code passes the filter, and the
                        // settlement fields below are set on it afterwards.
                        if (TextoHelper.Substring(strDados, 13, 1) == "U")
                        {
                            _Titulo.ValorRecebido = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 77, 15)) / 100);
                            _Titulo.Juros = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 17, 15)) / 100);
                            _Titulo.Multa = 0.00M;
                            _Titulo.Desconto = (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 32, 15)) / 100);
                            _Titulo.DataPagamento = ConversorHelper.Date(TextoHelper.Substring(strDados, 145, 2) + "/" + TextoHelper.Substring(strDados, 147, 2) + "/" + TextoHelper.Substring(strDados, 149, 4));
                            // The payment date set on the line before is kept only for occurrences
                            // 06 and 09 by the check that follows.
                            _Titulo.DataOcorrencia = ConversorHelper.Date(TextoHelper.Substring(strDados, 137, 2) + "/" + TextoHelper.Substring(strDados, 139, 2) + "/" + TextoHelper.Substring(strDados, 141, 4));

                            /// Somente se for Liquidacao o boleto esta pago
                            if (TextoHelper.Substring(strDados, 15, 2) != "06" && TextoHelper.Substring(strDados, 15, 2) != "09")
                                _Titulo.DataPagamento = null;

                            // If no new T line came before this U line, it gets the fee from the
                            // previous T line.
                            _Titulo.ValorTarifa = valortarifa;
                            _Titulos.Add(_Titulo);
                        }

                        // Only T and U lines go on to the filter; header, trailer and other
                        // segment lines stop here.
                        if (TextoHelper.Substring(strDados, 13, 1) != "T" && TextoHelper.Substring(strDados, 13, 1) != "U")
                        {
                            continue;
                        }

                        // Variavel Responsavel por trazer apenas os registro Selecioandos no Filtro do Arquivo.                        
                        if (!codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(strDados, 15, 2)))
                        {
                            // U lines with a code outside the selected liquidation codes stay in
                            // the list but get no credit date, paid value or Baixa flag.
                            continue;
                        }

                        // Segmento T foi apenas através do segmento U que Validaremos para
                        //subir o retorno.
                        if (TextoHelper.Substring(strDados, 13, 1) == "T")
                        {
                            continue;
                        }
                        else if (TextoHelper.Substring(strDados, 13, 1) == "U")
                        {
                            #region Registro 3

                            // para o retorno 240, Se a data de ocorrencia tiver zerada, a data de pagamento passa o ser a data de ocorrencia
                            // caso a data de pagamento tambem esteja zerada eh gravado o dia atual

                            // posição do 78 a 92 Valor do credito 
                            valorpago = ConversorHelper.Decimal(TextoHelper.Substring(strDados, 77, 15));

                            // se o valor for diferente de zero o valor deve ser dividido por 100 para trazer o valor decimal.
                            if (valorpago > 0.00M)
                                valorpago = valorpago / 100;

                            // posição do 146 a 153 Data de pagamento
                            dataCredito = TextoHelper.Substring(strDados, 145, 2) + "/" + TextoHelper.Substring(strDados, 147, 2) + "/" + TextoHelper.Substring(strDados, 149, 4);

                            // caso não tenha a Data de pagamento vem com zeros
                            if (dataCredito == "00/00/0000" || dataCredito == "  /  /    ")
                            {
                                // A credit date of zeros or blanks becomes today's date in the
                                // same dd/MM/yyyy form, so the same parser reads it.
                                dataCredito = DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            dataOcorrencia = ConversorHelper.Date(TextoHelper.Substring(strDados, 137, 2) + "/" + TextoHelper.Substring(strDados, 139, 2) + "/" + TextoHelper.Substring(strDados, 141, 4));

                            // An occurrence date that converts to DateTime.MinValue is replaced by
                            // the credit date string built above.
                            if (dataOcorrencia == DateTime.MinValue)
                                dataOcorrencia = ConversorHelper.Date(dataCredito);

                            _Titulo.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(strDados, 15, 2)));
                            _Titulo.DataCredito = ConversorHelper.Date(dataCredito);
                            _Titulo.DataPagamentoBoleto = dataOcorrencia;
                            // The boleto payment date and the fee date both take the occurrence
                            // date, not the credit date.
                            _Titulo.DataTarifa = dataOcorrencia;
                            _Titulo.ValorPago = valorpago;
                            // Baixa is set only on U lines that passed the liquidation filter.
                            _Titulo.Baixa = true;
                            #endregion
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
            List<MV_Titulos> _Titles = new List<MV_Titulos>();
            string strDados = string.Empty;
            string NossoNumeroUpload = string.Empty;
            string NumeroUpload = string.Empty;
            string Date = string.Empty;
            string Ocorrencia = string.Empty;
            decimal ValorTarifa = 0.00M;
            string dt = string.Empty;
            List<string> lstNossoNumero = new List<string>();
            // True while the current T line belongs to a written-off title. It stays set for every
            // following non-T line until the next T line.
            bool Tarifa = false;

            // First pass: collects the nosso número (20 characters from offset 37) of every T line
            // whose occurrence code is in Arquivos.CodigosMovimentoBaixa(). Only membership in
            // this list is used later.
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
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

            // Second pass: emits one fee title for each T/U pair whose title is not in the
            // written-off list. It also emits one when the T occurrence is 28, even if the title
            // is in the list.
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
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
                        // The header's generation date at offset 143 becomes the fallback date for
                        // U lines with no occurrence date, or empty when the field is zeros or
                        // blanks.
                        string dtTmp = TextoHelper.Substring(strDados, 143, 2) + "/" + TextoHelper.Substring(strDados, 145, 2) + "/" + TextoHelper.Substring(strDados, 147, 4);
                        if (dtTmp != "00/00/0000" && dtTmp != "  /  /    ")
                            Date = dtTmp;
                        else
                            Date = string.Empty;
                    }

                    // Read from every line, but only tested on T lines.
                    Ocorrencia = TextoHelper.Substring(strDados, 15, 2);
                    if (TextoHelper.Substring(strDados, 13, 1) == "T")
                    {
                        NossoNumeroUpload = TextoHelper.Substring(strDados, 37, 20).Trim();
                        if (!lstNossoNumero.Contains(NossoNumeroUpload) || Ocorrencia == "28")
                        {
                            NumeroUpload = TextoHelper.Substring(strDados, 58, 15).Trim();
                            // The T fee stays in raw cents here. The U amount is added to it
                            // before the single division by 100 below.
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
                            if (dt == "00/00/0000" || dt == "  /  /    ")
                                dt = string.Empty;

                            if (dt == "") dt = Date;
                            if (dt == "") dt = DateTime.Now.ToString("dd/MM/yyyy");

                            // Example: T fee 250 plus U amount 100 gives 350, which is emitted as
                            // 3.50.
                            ValorTarifa += (ConversorHelper.Decimal(TextoHelper.Substring(strDados, 107, 15)));
                        }
                        // Nothing is emitted for a written-off title or a zero total. After an
                        // emission the total is zero, so later non-T lines skip until the next T
                        // line sets a fee.
                        if (ValorTarifa == 0.00M || Tarifa == true)
                            continue;

                        ValorTarifa = ValorTarifa / 100;
                        #region Registro U

                        // Fee titles carry only the identification, the fee and its date. dt is
                        // the value set by the most recent U line.
                        MV_Titulos _Titulo = new MV_Titulos { Tarifa = true, Numero = NumeroUpload, NossoNumero = NossoNumeroUpload, ValorTarifa = ValorTarifa, DataTarifa = ConversorHelper.Date(dt) };
                        _Titles.Add(_Titulo);
                        #endregion

                        // Reset so the next pair starts from nothing.
                        NossoNumeroUpload = string.Empty;
                        NumeroUpload = string.Empty;
                        ValorTarifa = 0.00M;
                    }
                }
            }

            return _Titles;
        }

        /// <summary>
        /// Maps the parsed occurrence code to a label: 6 gives "Liquidação", 9 gives "Baixa", and
        /// any other code gives an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            string ret = string.Empty;

            switch (codTipoRetorno)
            {
                case 6:
                    ret = "Liquidação";
                    break;
                case 9:
                    ret = "Baixa";
                    break;
            }

            return ret;
        }
        #endregion
    }
}
