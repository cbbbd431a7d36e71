/*
 * Reads a CNAB 400 return file in one pass and turns each detail line into an MV_Titulos with
 * value, dates, interest, fine and discount. Lines whose return code passes the liquidation filter
 * and is 06 or 09 also get baixa fields: credit date, payment date, fee date, paid value and the
 * Baixa flag. Each line is handled on its own, with no pairing between lines.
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
    public class Unavanti : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            return CarregarRetornoBoleto();
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();
            MV_Titulos titulos = new MV_Titulos();

            string ln = string.Empty;
            decimal vlrTarifa = 0;
            string dtaCredito = string.Empty;
            // Codes 06 and 09 go in the third argument, and only CodigosLiquidacao400 is read from
            // the result.
            Entidades.MV_CodigosLiquidacao lstCodigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, null, new List<string> { "06", "09" });

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    ln = sr.ReadLine();

                    //Processa o arquivo linha a linha:
                    if (ln == null) { break; }

                    //Carrega os registros de títulos:
                    if (ConversorHelper.Int(TextoHelper.Substring(ln, 0, 1)) != 1) { continue; }
                    // Only lines with 1 in column 0 reach here; every other record type is
                    // skipped.
                    titulos = new MV_Titulos();
                    titulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(ln, 108, 2);
                    titulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(ln, 294, 1);
                    titulos.Layout = Layout.CNAB_400;
                    titulos.Numero = TextoHelper.Substring(ln, 116, 10).Trim();
                    titulos.NossoNumero = TextoHelper.Substring(ln, 70, 12).Trim();
                    titulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(ln, 152, 13)) / 100;
                    // Dates here carry a two-digit year: 150324 becomes 15/03/24 before
                    // conversion.
                    titulos.DataVencimento = ConversorHelper.Date(
                                                TextoHelper.Substring(ln, 146, 2) + "/" +
                                                TextoHelper.Substring(ln, 148, 2) + "/" +
                                                TextoHelper.Substring(ln, 150, 2));
                    titulos.ValorRecebido = ConversorHelper.Decimal(TextoHelper.Substring(ln, 253, 13)) / 100;
                    titulos.Juros = ConversorHelper.Decimal(TextoHelper.Substring(ln, 266, 13)) / 100;
                    titulos.Multa = ConversorHelper.Decimal(TextoHelper.Substring(ln, 279, 13)) / 100;
                    titulos.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(ln, 240, 13)) / 100;
                    titulos.DataPagamento = ConversorHelper.Date(
                                                TextoHelper.Substring(ln, 110, 2) + "/" +
                                                TextoHelper.Substring(ln, 112, 2) + "/" +
                                                TextoHelper.Substring(ln, 114, 2));
                    // Copied before DataPagamento may be cleared below, so DataOcorrencia keeps
                    // the date for every code.
                    titulos.DataOcorrencia = titulos.DataPagamento;
                    // Only codes 06 and 15 keep DataPagamento.
                    if (TextoHelper.Substring(ln, 108, 2) != "06" && TextoHelper.Substring(ln, 108, 2) != "15")
                        titulos.DataPagamento = null;

                    // For code 28 the amount read as ValorRecebido is moved into Valor, and
                    // ValorRecebido is zeroed.
                    if (TextoHelper.Substring(ln, 108, 2) == "28")
                    {
                        titulos.Valor = titulos.ValorRecebido;
                        titulos.ValorRecebido = 0;
                    }
                    lstTitulos.Add(titulos);

                    //Carregar registros pela baixa:
                    //Carrego somente registro com Desconto, Protestados, Liquidados, Abatimentos. E esses filtrados pelo usuário:
                    if (lstCodigosLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(ln, 108, 2)))
                    {
                        // Baixa fields are filled only for 06 and 09, even if the filter list
                        // admits other codes.
                        if (TextoHelper.Substring(ln, 108, 2) == "06" || TextoHelper.Substring(ln, 108, 2) == "09")
                        {
                            // ValorPago reuses the 253..265 field also read as ValorRecebido.
                            vlrTarifa = ConversorHelper.Decimal(TextoHelper.Substring(ln, 253, 13));
                            if (vlrTarifa > 0) vlrTarifa /= 100;
                            // Century 20 is prefixed, so 150324 gives 15/03/2024; a zeroed or
                            // blank field falls back to the occurrence date at 110..115.
                            dtaCredito = TextoHelper.Substring(ln, 295, 2) + "/" + TextoHelper.Substring(ln, 297, 2) + "/20" + TextoHelper.Substring(ln, 299, 2);
                            if ((dtaCredito == "00/00/2000") || (dtaCredito == "  /  /20  ")) dtaCredito = TextoHelper.Substring(ln, 110, 2) + "/" + TextoHelper.Substring(ln, 112, 2) + "/20" + TextoHelper.Substring(ln, 114, 2);
                            // The credit date is normalized to dd/MM/yyyy; a MinValue result or an
                            // exception gives today's date instead.
                            try
                            {
                                DateTime _DateTime = ConversorHelper.Date(dtaCredito);
                                if (_DateTime == DateTime.MinValue)
                                    dtaCredito = DateTime.Now.ToString("dd/MM/yyyy");
                                else dtaCredito = _DateTime.ToString("dd/MM/yyyy");
                            }
                            catch (Exception)
                            {
                                dtaCredito = DateTime.Now.ToString("dd/MM/yyyy");
                            }
                            titulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(ln, 108, 2)));
                            titulos.DataCredito = ConversorHelper.Date(dtaCredito);
                            // Prefers the occurrence date and uses the credit date only when the
                            // occurrence date converts to DateTime.MinValue.
                            if (ConversorHelper.Date(titulos.DataOcorrencia) == DateTime.MinValue)
                                titulos.DataPagamentoBoleto = ConversorHelper.Date(dtaCredito);
                            else titulos.DataPagamentoBoleto = ConversorHelper.Date(titulos.DataOcorrencia);
                            titulos.DataTarifa = ConversorHelper.Date(dtaCredito);
                            titulos.ValorPago = vlrTarifa;
                            titulos.Baixa = true;
                        }
                    }
                }
            }

            return lstTitulos;
        }

        /// <summary>
        /// Any code other than 6 or 9 gives an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6: return "Liquidação Normal";
                case 9: return "Baixado Automat. via Arquivo";
            }

            return string.Empty;
        }
    }
}
