/*
 * Parses a return file into MV_Titulos, keeping only lines exactly 400 characters long whose first
 * character converts to 1. CarregarRetornoBoleto reads fixed zero-based positions: the occurrence
 * code at 100–101, an eight-character motive at 366, NossoNumero at 62, amounts with two implied
 * decimals, and two-digit date parts. Codes 06 and 08, when present in the configured set, mark
 * the title as settled. They also fill credit, boleto payment and fee dates, the paid value, and
 * the fee read at 175. The file path and configured codes come from BancosBase.FiltrosParamentros.
 */
namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    using Evvavex.Util;
    using Jalritor.Boleto.Cobranca.Retorno.Entidades;
    using System;
    using System.Collections.Generic;
    using System.IO;

    public class Votorantim : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            return this.CarregarRetornoBoleto();
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();
            MV_Titulos unTitulos = new MV_Titulos();

            String linha = String.Empty;
            Decimal tarifa;
            tarifa = 0;
            Decimal vltoRec;
            vltoRec = 0;
            String strDatCredito = String.Empty;
            // A line settles only if its code is in this set, built from the configured codes and
            // 06/08, and is also 06 or 08.
            Entidades.MV_CodigosLiquidacao codLiquidacao = Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, null, new List<string> { "06", "08" });

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                // The loop exits when ReadLine returns null, since CanRead remains true while the
                // reader is open.
                while (sr.BaseStream.CanRead == true)
                {
                    linha = sr.ReadLine();
                    if (linha == null)
                        break;

                    // A line of any other length is skipped before its record type is examined.
                    if (linha.Length == 400)
                    {
                        // Among 400-character lines, only those whose first character converts to
                        // 1 produce a title.
                        if (ConversorHelper.Int(TextoHelper.Substring(linha, 0, 1)) != 1)
                            continue;

                        unTitulos = new MV_Titulos();
                        // Every branch below compares the code at 100–101, not any other position.
                        unTitulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 100, 2);
                        unTitulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 366, 8);
                        unTitulos.Layout = Layout.CNAB_400;
                        unTitulos.Numero = TextoHelper.Substring(linha, 116, 10).Trim();
                        unTitulos.NossoNumero = TextoHelper.Substring(linha, 62, 10).Trim();
                        // Amounts are 13 digits with two implied decimals: "0000000012345" gives
                        // 123.45.
                        unTitulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(linha, 152, 13)) / 100;
                        unTitulos.DataVencimento = ConversorHelper.Date(
                                    TextoHelper.Substring(linha, 146, 2) + "/" +
                                    TextoHelper.Substring(linha, 148, 2) + "/" +
                                    TextoHelper.Substring(linha, 150, 2));

                        unTitulos.ValorRecebido = ConversorHelper.Decimal(TextoHelper.Substring(linha, 253, 13)) / 100;
                        unTitulos.Juros = ConversorHelper.Decimal(TextoHelper.Substring(linha, 266, 13)) / 100;
                        unTitulos.Multa = ConversorHelper.Decimal(TextoHelper.Substring(linha, 279, 13)) / 100;
                        unTitulos.Desconto = ConversorHelper.Decimal(TextoHelper.Substring(linha, 240, 13)) / 100;
                        unTitulos.DataPagamento = ConversorHelper.Date(
                                    TextoHelper.Substring(linha, 110, 2) + "/" +
                                    TextoHelper.Substring(linha, 112, 2) + "/" +
                                    TextoHelper.Substring(linha, 114, 2));

                        // This copy is taken before DataPagamento may be cleared, so
                        // DataOcorrencia keeps the line's date for every code.
                        unTitulos.DataOcorrencia = unTitulos.DataPagamento;

                        // Only 06 and 08 keep DataPagamento. Other codes leave it null.
                        if (TextoHelper.Substring(linha, 100, 2) != "06" &&
                            TextoHelper.Substring(linha, 100, 2) != "08")
                            unTitulos.DataPagamento = new DateTime?();

                        // For code 28, the received amount becomes Valor and ValorRecebido is
                        // zeroed.
                        if (TextoHelper.Substring(linha, 100, 2) == "28")
                        {
                            unTitulos.Valor = unTitulos.ValorRecebido;
                            unTitulos.ValorRecebido = 0;
                        }

                        // This value is overwritten on every detail line before use, so no line
                        // sees another line's fee. It is stored only on titles that reach the
                        // settlement block.
                        tarifa = ConversorHelper.Decimal(TextoHelper.Substring(linha, 175, 13)) / 100; //Valor Tarifa Cobrança

                        // The title is listed before the settlement fields are set. Those fields
                        // still land on it, because the list holds the same reference.
                        lstTitulos.Add(unTitulos);

                        if (codLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 100, 2)))
                        {
                            if (TextoHelper.Substring(linha, 100, 2) == "06" ||
                                TextoHelper.Substring(linha, 100, 2) == "08")
                            {
                                // Only a positive raw value is divided, so zero stays zero and
                                // "0000000010000" gives 100.00.
                                vltoRec = ConversorHelper.Decimal(TextoHelper.Substring(linha, 253, 13));
                                if (vltoRec > 0)
                                    vltoRec /= 100;

                                // The credit date at 295–300 gets a four-digit year: "050424"
                                // becomes "05/04/2024".
                                strDatCredito = TextoHelper.Substring(linha, 295, 2) + "/" +
                                                                  TextoHelper.Substring(linha, 297, 2) + "/20" + TextoHelper.Substring(linha, 299, 2);

                                // Exact zeros or exact blanks fall back to the occurrence date at
                                // 110–115, built with the same "20" prefix.
                                if (strDatCredito == "00/00/2000" | strDatCredito == "  /  /20  ")
                                    strDatCredito = TextoHelper.Substring(linha, 110, 2) + "/" +
                                                                  TextoHelper.Substring(linha, 112, 2) + "/20" + TextoHelper.Substring(linha, 114, 2);

                                // A date that throws or converts to DateTime.MinValue is replaced
                                // by today. Any other date is rewritten as dd/MM/yyyy.
                                try
                                {
                                    System.DateTime dateCredito = ConversorHelper.Date(strDatCredito);
                                    if (dateCredito == DateTime.MinValue)
                                        strDatCredito = DateTime.Now.ToString("dd/MM/yyyy");
                                    else
                                        strDatCredito = dateCredito.ToString("dd/MM/yyyy");
                                }
                                catch (Exception)
                                {
                                    strDatCredito = DateTime.Now.ToString("dd/MM/yyyy");
                                }


                                // Code 08 gets an empty TipoRetorno, because the mapping only
                                // labels 6 and 15.
                                unTitulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(linha, 100, 2)));
                                unTitulos.ValorTarifa = tarifa;
                                unTitulos.DataCredito = ConversorHelper.Date(strDatCredito);
                                // The boleto payment date prefers the occurrence date and uses the
                                // credit date only when the occurrence date converts to
                                // DateTime.MinValue.
                                if (ConversorHelper.Date(unTitulos.DataOcorrencia) == DateTime.MinValue)
                                    unTitulos.DataPagamentoBoleto = ConversorHelper.Date(strDatCredito);
                                else
                                    unTitulos.DataPagamentoBoleto = ConversorHelper.Date(unTitulos.DataOcorrencia);
                                unTitulos.DataTarifa = ConversorHelper.Date(strDatCredito);
                                unTitulos.ValorPago = vltoRec;
                                unTitulos.Baixa = true;
                            }
                        }
                    }
                }
            }

            return lstTitulos;
        }

        /// <summary>
        /// Returns a label for 6 or 15 and an empty string for any other value.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação Normal";
                case 15:
                    return "Liquidação em Cartório";

            }
            return string.Empty;
        }

    }
}
