/*
 * Reads a bank return file in the 400-column layout, one line at a time, and turns each detail
 * line into an MV_Titulos. Carregar is the public entry point and hands off to
 * CarregarRetornoBoleto. That method slices fixed zero-based positions out of each line, divides
 * amounts by 100 and builds dates from two-digit pieces. The occurrence code at positions 108–109
 * decides three things: whether the payment date is kept, whether Valor is swapped for the
 * received amount, and whether settlement fields are filled. The file path and the accepted codes
 * are read from the shared BancosBase.FiltrosParamentros.
 */
namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    using Evvavex.Util;
    using Jalritor.Boleto.Cobranca.Retorno.Entidades;
    using System;
    using System.Collections.Generic;
    using System.IO;

    public class Sisprime : BancosBase
    {
        /// <summary>
        /// Each call rereads the file and returns a new list, because nothing is cached between
        /// calls.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            return this.CarregarRetornoBoleto();
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> lstTitulos = new List<MV_Titulos>();
            MV_Titulos unTitulos = new MV_Titulos();

            String linha = String.Empty;
            Decimal vltoRec;
            vltoRec = 0;
            String strDatCredito = String.Empty;
            // Only codes in this set can reach the settlement block. The set is built from the
            // configured codes together with the literal list passed here.
            Entidades.MV_CodigosLiquidacao codLiquidacao = Arquivos.RetornaCodigosLiquidacao(BancosBase.FiltrosParamentros.CodigosLiquidacao, null, new List<string> { "06", "15", "28", "17" });

            using (StreamReader sr = new StreamReader(BancosBase.FiltrosParamentros.DiretorioArquivo))
            {
                // CanRead stays true while the reader is open, so the loop actually ends when
                // ReadLine returns null at end of file.
                while (sr.BaseStream.CanRead == true)
                {
                    linha = sr.ReadLine();
                    if (linha == null)
                        break;


                    // Only lines whose first character converts to 1 become titles. Every other
                    // line is skipped without an entry.
                    if (ConversorHelper.Int(TextoHelper.Substring(linha, 0, 1)) == 1)
                    {
                        // Each line needs a new object, because the previous one is already held
                        // in the list.
                        unTitulos = new MV_Titulos();
                        unTitulos.OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 108, 2);
                        unTitulos.OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 318, 2);
                        unTitulos.Layout = Layout.CNAB_400;
                        unTitulos.Numero = TextoHelper.Substring(linha, 116, 10).Trim();
                        unTitulos.NossoNumero = TextoHelper.Substring(linha, 70, 12).Trim();
                        // Amounts are 13 digits with two implied decimals, so "0000000012345"
                        // becomes 123.45.
                        unTitulos.Valor = ConversorHelper.Decimal(TextoHelper.Substring(linha, 152, 13)) / 100;
                        // The due date is built as dd/MM/yy from positions 146–151. For example,
                        // "150324" gives "15/03/24".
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

                        // This copy is taken before the payment date may be cleared below, so the
                        // occurrence date keeps the line's date for every code.
                        unTitulos.DataOcorrencia = unTitulos.DataPagamento;

                        // Only codes 06 and 15 keep a payment date. Any other code leaves
                        // DataPagamento null.
                        if (TextoHelper.Substring(linha, 108, 2) != "06" &&
                            TextoHelper.Substring(linha, 108, 2) != "15")
                            unTitulos.DataPagamento = new DateTime?();

                        // For code 28, the amount at position 253 moves into Valor and
                        // ValorRecebido becomes zero.
                        if (TextoHelper.Substring(linha, 108, 2) == "28")
                        {
                            unTitulos.Valor = unTitulos.ValorRecebido;
                            unTitulos.ValorRecebido = 0;
                        }

                        // The title is added before the settlement fields are set. Those later
                        // assignments still reach it, because the list holds the same object.
                        lstTitulos.Add(unTitulos);

                        if (codLiquidacao.CodigosLiquidacao400.Contains(TextoHelper.Substring(linha, 108, 2)))
                        {
                            // Code 28 can be in the set but stops here, so it is listed without
                            // settlement data. Code 17 passes but gets an empty TipoRetorno.
                            if (TextoHelper.Substring(linha, 108, 2) == "06" ||
                                TextoHelper.Substring(linha, 108, 2) == "15" ||
                                TextoHelper.Substring(linha, 108, 2) == "17")
                            {
                                vltoRec = ConversorHelper.Decimal(TextoHelper.Substring(linha, 253, 13));
                                if (vltoRec > 0)
                                    vltoRec /= 100;

                                // The credit date at 295–300 gets a four-digit year by prefixing
                                // "20". For example, "050424" becomes "05/04/2024".
                                strDatCredito = TextoHelper.Substring(linha, 295, 2) + "/" +
                                                                  TextoHelper.Substring(linha, 297, 2) + "/20" + TextoHelper.Substring(linha, 299, 2);

                                // An all-zero or blank credit date falls back to the occurrence
                                // date at 110–115, built the same way.
                                if (strDatCredito == "00/00/2000" | strDatCredito == "  /  /20  ")
                                    strDatCredito = TextoHelper.Substring(linha, 110, 2) + "/" +
                                                                  TextoHelper.Substring(linha, 112, 2) + "/20" + TextoHelper.Substring(linha, 114, 2);

                                // If conversion throws or yields DateTime.MinValue, today's date
                                // is used. Otherwise the date is rewritten as dd/MM/yyyy.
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


                                unTitulos.TipoRetorno = RetornaTipoRetorno(ConversorHelper.Int(TextoHelper.Substring(linha, 108, 2)));
                                unTitulos.DataCredito = ConversorHelper.Date(strDatCredito);
                                // The occurrence date is preferred. The credit date is used only
                                // when the occurrence date converts to DateTime.MinValue.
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
        /// Maps 6 and 15 to a label. Every other code, including 17, yields an empty string.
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
