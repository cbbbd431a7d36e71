/*
 * Reads a bank return file that may hold CNAB 400 records, CNAB 240 T/U segment pairs, or both. It
 * yields two kinds of MV_Titulos entries: title occurrences with write-off data, and separate
 * tariff entries. Carregar calls CarregarRetornoBoleto first and CarregarRetornoTarifa second, so
 * occurrence entries precede tariff entries in the result. The file at
 * FiltrosParamentros.DiretorioArquivo is opened three times: once for occurrences and twice for
 * tariffs. In the 240 layout a T segment opens an entry and the U segment after it completes it,
 * so both readers rely on that order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Safra : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> ETitulos = new List<MV_Titulos>();

            ETitulos.AddRange(CarregarRetornoBoleto());
            ETitulos.AddRange(CarregarRetornoTarifa());

            return ETitulos;
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> ETitulos = new List<MV_Titulos>();
            MV_Titulos ETitulo = new MV_Titulos();

            string conteudoArquivo = string.Empty;
            decimal tarifa = 0;
            decimal valorPago = 0;
            string dtCredito = string.Empty;
            // CodigosLiquidacao400 gates write-off for 400 records and CodigosLiquidacao240 for U
            // segments. Both come from the configured codes together with these two literal lists.
            MV_CodigosLiquidacao ECodigosLiq = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao
                                                                                  , new List<string>() { "06" }
                                                                                  , new List<string>() { "06", "15", "05" });
            using (var Arquivo = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (Arquivo.BaseStream.CanRead)
                {
                    conteudoArquivo = Arquivo.ReadLine();

                    if (conteudoArquivo == null)
                        break;

                    // Here no NUL characters are stripped, so the 400-length test applies to the
                    // raw line.
                    if (conteudoArquivo.Length == 400) // Layout 400
                    {
                        #region Layout 400
                        // Only 400 records whose first character parses to 1 become entries.
                        if (TextoHelper.Substring(conteudoArquivo, 0, 1).Int() != 1) // 1 = TRANSACAO
                            continue;

                        ETitulo = new MV_Titulos();

                        ETitulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(conteudoArquivo, 108, 2);
                        // The motive code is 3 characters at offset 104, directly before the
                        // 2-character occurrence code at 108.
                        ETitulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(conteudoArquivo, 104, 3);
                        ETitulo.Layout = Layout.CNAB_400;
                        // Numero takes 7 characters at offset 119 and NossoNumero 9 at offset 62,
                        // both trimmed.
                        ETitulo.Numero = TextoHelper.Substring(conteudoArquivo, 119, 7).Trim();
                        ETitulo.NossoNumero = TextoHelper.Substring(conteudoArquivo, 62, 9).Trim();
                        ETitulo.Valor = TextoHelper.Substring(conteudoArquivo, 152, 13).Decimal() / 100;
                        ETitulo.DataVencimento = (TextoHelper.Substring(conteudoArquivo, 146, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 148, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 150, 2)).Date();
                        ETitulo.ValorRecebido = (TextoHelper.Substring(conteudoArquivo, 253, 13)).Decimal() / 100;
                        ETitulo.Juros = (TextoHelper.Substring(conteudoArquivo, 266, 13)).Decimal() / 100;
                        // Multa is read from offset 279 in this layout instead of being fixed at
                        // zero. Like the other amounts, it is in cents: "0000000000250" gives
                        // 2.50.
                        ETitulo.Multa = (TextoHelper.Substring(conteudoArquivo, 279, 13)).Decimal() / 100;
                        ETitulo.Desconto = (TextoHelper.Substring(conteudoArquivo, 240, 13)).Decimal() / 100;
                        ETitulo.DataPagamento = (TextoHelper.Substring(conteudoArquivo, 110, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 112, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 114, 2)).Date();
                        ETitulo.DataOcorrencia = ETitulo.DataPagamento;
                        // The payment date survives only for codes 06, 05 and 15, the same three
                        // that get write-off fields below.
                        if ((TextoHelper.Substring(conteudoArquivo, 108, 2) != "06") && (TextoHelper.Substring(conteudoArquivo, 108, 2) != "05") && (TextoHelper.Substring(conteudoArquivo, 108, 2) != "15"))
                            ETitulo.DataPagamento = null;


                        // For code 28, the received amount replaces Valor and ValorRecebido is
                        // zeroed.
                        if (TextoHelper.Substring(conteudoArquivo, 108, 2) == "28")
                        {
                            ETitulo.Valor = ETitulo.ValorRecebido;
                            ETitulo.ValorRecebido = 0;
                        }

                        // Each transaction record is listed before the liquidation test.
                        // Non-liquidation records are still returned, only without write-off
                        // fields.
                        ETitulos.Add(ETitulo);
                        #endregion
                        if (!ECodigosLiq.CodigosLiquidacao400.Contains(TextoHelper.Substring(conteudoArquivo, 108, 2)))
                            continue;

                        #region Baixa
                        // Because these codes match the ones whose DataPagamento was kept above,
                        // DataPagamentoBoleto below receives a real payment date rather than null.
                        if ((TextoHelper.Substring(conteudoArquivo, 108, 2) == "06") || (TextoHelper.Substring(conteudoArquivo, 108, 2) == "05") || (TextoHelper.Substring(conteudoArquivo, 108, 2) == "15"))
                        {
                            valorPago = ConversorHelper.Decimal(TextoHelper.Substring(conteudoArquivo, 253, 13));

                            if (valorPago > 0)
                                valorPago = valorPago / 100;

                            // The credit date is read from offset 295 with "20" prefixed to the
                            // year, so "150324" becomes "15/03/2024".
                            dtCredito = TextoHelper.Substring(conteudoArquivo, 295, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 297, 2) + "/" + "20" + TextoHelper.Substring(conteudoArquivo, 299, 2);
                            if (dtCredito == "00/00/0000")
                                dtCredito = System.DateTime.Now.ToString("dd/MM/yyyy");

                            try
                            {
                                // DateTime.MinValue or a conversion exception both fall back to
                                // today's date; otherwise the date is normalised to dd/MM/yyyy.
                                var dtVerificacao = ConversorHelper.Date(dtCredito);
                                if (dtVerificacao == DateTime.MinValue)
                                    dtCredito = System.DateTime.Now.ToString("dd/MM/yyyy");
                                else
                                    dtCredito = dtVerificacao.ToString("dd/MM/yyyy");
                            }
                            catch (Exception)
                            {
                                dtCredito = System.DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            ETitulo.TipoRetorno = RetornaTipoRetornoLayout400(TextoHelper.Substring(conteudoArquivo, 108, 2).Int());
                            ETitulo.DataCredito = dtCredito.Date();
                            // In this layout DataPagamentoBoleto takes the payment date, while
                            // DataCredito and DataTarifa take the credit date.
                            ETitulo.DataPagamentoBoleto = ConversorHelper.Date(ETitulo.DataPagamento);
                            ETitulo.DataTarifa = dtCredito.Date();
                            ETitulo.ValorPago = valorPago;
                            ETitulo.Baixa = true;
                        }
                        #endregion
                    }
                    else if (TextoHelper.Substring(conteudoArquivo, 13, 1) == "T")
                    {
                        // The character at offset 13 marks the segment. A T segment starts a fresh
                        // entry but does not list it; its tariff from offset 198 waits in the
                        // local tarifa until the U segment arrives.
                        ETitulo = new MV_Titulos();
                        ETitulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(conteudoArquivo, 15, 2);
                        ETitulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(conteudoArquivo, 213, 2);
                        ETitulo.Layout = Layout.CNAB_240;
                        ETitulo.Numero = TextoHelper.Substring(conteudoArquivo, 58, 15).Trim();
                        ETitulo.NossoNumero = TextoHelper.Substring(conteudoArquivo, 37, 10).Trim();
                        ETitulo.Cliente = TextoHelper.Substring(conteudoArquivo, 148, 40).Trim();
                        // 240 amounts are 15 digits in cents. Dates carry a four-digit year, so
                        // "15032024" at offset 73 gives "15/03/2024".
                        ETitulo.Valor = TextoHelper.Substring(conteudoArquivo, 81, 15).Decimal() / 100;
                        ETitulo.DataVencimento = (TextoHelper.Substring(conteudoArquivo, 73, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 75, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 77, 4)).Date();
                        tarifa = TextoHelper.Substring(conteudoArquivo, 198, 15).Decimal() / 100;

                    }
                    else if (TextoHelper.Substring(conteudoArquivo, 13, 1) == "U")
                    {
                        // The U segment completes the entry opened by the preceding T, copies in
                        // the saved tariff and only then adds the entry to the list.
                        ETitulo.ValorRecebido = TextoHelper.Substring(conteudoArquivo, 77, 15).Decimal() / 100;
                        ETitulo.Juros = TextoHelper.Substring(conteudoArquivo, 17, 15).Decimal() / 100;
                        ETitulo.Multa = 0;
                        ETitulo.Desconto = TextoHelper.Substring(conteudoArquivo, 32, 15).Decimal() / 100;
                        ETitulo.DataPagamento = (TextoHelper.Substring(conteudoArquivo, 137, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 139, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 141, 4)).Date();
                        ETitulo.DataOcorrencia = ETitulo.DataPagamento;
                        // The occurrence code is read from the U line at offset 15. The payment
                        // date is kept only for 06 and 09, the two codes
                        // RetornaTipoRetornoLayout240 labels.
                        if ((TextoHelper.Substring(conteudoArquivo, 15, 2) != "06") && (TextoHelper.Substring(conteudoArquivo, 15, 2) != "09"))
                            ETitulo.DataPagamento = null;

                        ETitulo.ValorTarifa = tarifa;
                        ETitulos.Add(ETitulo);
                    }

                    // From here on, only T and U segments reach the 240 write-off step.
                    if (TextoHelper.Substring(conteudoArquivo, 13, 1) != "T" && TextoHelper.Substring(conteudoArquivo, 13, 1) != "U")
                        continue;

                    // Codes not in CodigosLiquidacao240 leave the entry without write-off data.
                    if (!ECodigosLiq.CodigosLiquidacao240.Contains(TextoHelper.Substring(conteudoArquivo, 15, 2)))
                        continue;

                    #region Baixa
                    if (TextoHelper.Substring(conteudoArquivo, 13, 1) == "T")
                    {
                        // A T segment stops here because its entry is finished only by the
                        // following U. The write-off is applied when that U line passes the same
                        // code test.
                        continue;
                    }
                    else if (TextoHelper.Substring(conteudoArquivo, 13, 1) == "U")
                    {
                        // The credit date reuses the U payment date at offset 137, so "15032024"
                        // gives "15/03/2024". An all-zero or blank field is replaced with today.
                        dtCredito = TextoHelper.Substring(conteudoArquivo, 137, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 139, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 141, 4);
                        if ((dtCredito == "00/00/0000") || (dtCredito == "  /  /    "))
                            dtCredito = System.DateTime.Now.ToString("dd/MM/yyyy");
                    }

                    ETitulo.TipoRetorno = RetornaTipoRetornoLayout240(TextoHelper.Substring(conteudoArquivo, 15, 2).Int());
                    ETitulo.DataCredito = dtCredito.Date();
                    ETitulo.DataPagamentoBoleto = dtCredito.Date();
                    ETitulo.DataTarifa = dtCredito.Date();
                    // ValorPago mirrors ValorRecebido; the 240 path reads no separate paid field.
                    ETitulo.ValorPago = ETitulo.ValorRecebido;
                    ETitulo.Baixa = true;
                    #endregion
                }
            }

            return ETitulos;
        }

        /// <summary>
        /// Builds one tariff entry per T/U pair that carries a nonzero tariff, excluding titles
        /// recorded with a write-off movement code. The first pass collects the NossoNumero of
        /// every T segment whose code is in Arquivos.CodigosMovimentoBaixa(). The second pass walks
        /// the file again, tracking the last header generation date, the current T segment and
        /// whether it belongs to a write-off.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> ETitulos = new List<MV_Titulos>();

            string conteudoArquivo = string.Empty;
            string nossoNumero = string.Empty;
            string dtTarifa = string.Empty;
            string dtGeracao = string.Empty;
            decimal tarifa = 0;
            string NumeroDocumento = string.Empty;
            string dtTarifaConvertida = string.Empty;
            // This list holds NossoNumero values, not codes, despite sharing its name with
            // Arquivos.CodigosMovimentoBaixa().
            var CodigosMovimentoBaixa = new List<string>();
            // ListaBaixa carries the verdict for the latest T segment to the lines after it, until
            // the next T resets it.
            var ListaBaixa = false;

            #region Adicionar o nosso numero das liquidações/baixas em uma lista
            using (var Arquivo = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (Arquivo.BaseStream.CanRead)
                {
                    conteudoArquivo = Arquivo.ReadLine();

                    if (conteudoArquivo == null)
                        break;

                    if ((TextoHelper.Substring(conteudoArquivo, 13, 1) == "T") && (Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(conteudoArquivo, 15, 2))))
                    {
                        // NossoNumero is read as 20 characters at offset 37, the same width the
                        // second pass uses, so Contains compares values of equal width.
                        nossoNumero = TextoHelper.Substring(conteudoArquivo, 37, 20).Trim();
                        CodigosMovimentoBaixa.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                }
            }
            #endregion

            using (StreamReader Arquivo = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (Arquivo.BaseStream.CanRead)
                {
                    conteudoArquivo = Arquivo.ReadLine();

                    if (conteudoArquivo == null)
                        break;

                    // A line with 0 at offset 7 sets dtGeracao from offset 143 as dd/MM/yyyy. An
                    // all-zero or blank date clears it, so it only serves as a fallback when
                    // present.
                    if (TextoHelper.Substring(conteudoArquivo, 7, 1) == "0")
                    {
                        string dtNovaGeracao = TextoHelper.Substring(conteudoArquivo, 143, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 145, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 147, 4);
                        if ((dtNovaGeracao != "00/00/0000") && (dtNovaGeracao != "  /  /    "))
                            dtGeracao = dtNovaGeracao;
                        else
                            dtGeracao = string.Empty;
                    }
                    #region Detalhe
                    // dtTarifa holds the 2-character occurrence code at offset 15, not a date; it
                    // is only compared with 28 below.
                    dtTarifa = TextoHelper.Substring(conteudoArquivo, 15, 2);

                    if (TextoHelper.Substring(conteudoArquivo, 13, 1) == "T")
                    {
                        nossoNumero = TextoHelper.Substring(conteudoArquivo, 37, 20).Trim();

                        // A T counts as a tariff candidate when its NossoNumero was not collected
                        // in the first pass. A code of 28 also qualifies it, even when the
                        // NossoNumero was collected.
                        if ((!CodigosMovimentoBaixa.Contains(nossoNumero)) || (dtTarifa == "28"))
                        {
                            NumeroDocumento = TextoHelper.Substring(conteudoArquivo, 58, 15).Trim();
                            // The T tariff stays in cents here; division by 100 happens once,
                            // after the U value is added.
                            tarifa = TextoHelper.Substring(conteudoArquivo, 198, 15).Decimal();
                            ListaBaixa = false;
                        }

                        else
                            ListaBaixa = true;
                    }
                    else
                    {
                        if (TextoHelper.Substring(conteudoArquivo, 13, 1) == "U")
                        {
                            if (ListaBaixa == false)
                            {
                                // The tariff date falls back in order: U date at offset 137, then
                                // the last header date, then today.
                                string dtRetorno = TextoHelper.Substring(conteudoArquivo, 137, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 139, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 141, 4);
                                if ((dtRetorno == "00/00/0000") || (dtRetorno == "  /  /    "))
                                    dtTarifaConvertida = string.Empty;
                                else
                                    dtTarifaConvertida = dtRetorno;

                                if (dtTarifaConvertida == "")
                                    dtTarifaConvertida = dtGeracao;

                                if (dtTarifaConvertida == "")
                                    dtTarifaConvertida = DateTime.Now.ToString("dd/MM/yyyy");

                                // For example, a T tariff of 000000000000150 plus a U value of
                                // 000000000000050 gives 200 cents, emitted below as 2.00.
                                tarifa += TextoHelper.Substring(conteudoArquivo, 107, 15).Decimal();
                            }
                        }
                        #endregion

                        // This test runs for every line that is not a T, not only U segments. Any
                        // such line with a pending nonzero tariff and ListaBaixa false emits an
                        // entry.
                        if ((tarifa == 0) || (ListaBaixa == true)) /*Não tem tarifa ou é título de baixa, não devo adicionar à lista */
                            continue;

                        tarifa = tarifa / 100;
                        ETitulos.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = NumeroDocumento,
                            NossoNumero = nossoNumero,
                            ValorTarifa = tarifa,
                            DataTarifa = dtTarifaConvertida.Date()
                        });

                        // Clearing the pending values after emitting stops a later non-T line from
                        // emitting the same tariff again.
                        nossoNumero = string.Empty;
                        NumeroDocumento = string.Empty;
                        tarifa = 0;
                    }
                }
            }

            return ETitulos;
        }

        /// <summary>
        /// Labels for the 400 layout: 06 and 15 map to text, and any other code gives an empty
        /// string.
        /// </summary>
        private string RetornaTipoRetornoLayout400(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 06: // LIQUIDAÇÃO
                    return "Liquidação Normal";
                case 15: // LIQUIDAÇÃO EM CARTÓRIO
                    return "Liquidação em Cartório";
            }

            return string.Empty;
        }

        /// <summary>
        /// Labels for the 240 layout: 06 and 09 map to text, and any other code gives an empty
        /// string.
        /// </summary>
        private string RetornaTipoRetornoLayout240(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 06: // LIQUIDAÇÃO
                    return "Liquidação";
                case 09: // BAIXA
                    return "Baixa";
            }

            return string.Empty;
        }
    }
}
