/*
 * Reads a CNAB 400 return file line by line and turns each transaction record into an MV_Titulos
 * entry. Entries with the liquidation codes 06 or 08 also get the write-off fields: paid value,
 * credit date and Baixa. Carregar hands straight to CarregarRetornoBoleto. That method builds the
 * allowed liquidation codes first, then opens the file at FiltrosParamentros.DiretorioArquivo.
 * RetornaTipoRetorno only labels the two write-off codes. Lines whose length is not exactly 400
 * are ignored.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Pine : BancosBase
    {
        public override List<MV_Titulos> Carregar()
        {
            return CarregarRetornoBoleto();
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> ETitulos = new List<MV_Titulos>();
            MV_Titulos ETitulo = new MV_Titulos();

            string conteudoArquivo = string.Empty;
            decimal valorPago = 0;
            string dtCredito = string.Empty;
            // The codes come from the configured FiltrosParamentros.CodigosLiquidacao plus this
            // literal list. A record is written off below only when its occurrence code is in
            // CodigosLiquidacao400 and is also 06 or 08.
            MV_CodigosLiquidacao ECodigosLiq = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao
                                                                                  , null
                                                                                  , new List<string>() { "06", "08" });

            using (StreamReader Arquivo = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (Arquivo.BaseStream.CanRead)
                {
                    conteudoArquivo = Arquivo.ReadLine();

                    if (conteudoArquivo == null)
                        break;

                    // NUL characters are stripped before the length test, so a record padded with
                    // them can still measure exactly 400.
                    conteudoArquivo = conteudoArquivo.Replace(Convert.ToChar(0).ToString(), "");

                    if (conteudoArquivo.Length == 400) // Layout 400
                    {
                        #region Layout 400
                        // Only records whose first character parses to 1 become entries; every
                        // other record type is skipped.
                        if (TextoHelper.Substring(conteudoArquivo, 0, 1).Int() != 1) // 1 = TRANSACAO
                            continue;

                        // Records with occurrence code 01 produce no entry at all.
                        if (TextoHelper.Substring(conteudoArquivo, 108, 2) == "01")
                            continue;

                        ETitulo = new MV_Titulos();

                        ETitulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(conteudoArquivo, 108, 2);
                        ETitulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(conteudoArquivo, 377, 2);
                        ETitulo.Layout = Layout.CNAB_400;
                        ETitulo.Numero = TextoHelper.Substring(conteudoArquivo, 116, 10).Trim();
                        ETitulo.NossoNumero = TextoHelper.Substring(conteudoArquivo, 62, 11).Trim();
                        // Amounts are 13 digits in cents, so "0000000012345" becomes 123.45.
                        ETitulo.Valor = TextoHelper.Substring(conteudoArquivo, 152, 13).Decimal() / 100;
                        // Dates are built as dd/MM/yy from three 2-character fields. For example,
                        // "150324" at offset 146 gives "15/03/24".
                        ETitulo.DataVencimento = (TextoHelper.Substring(conteudoArquivo, 146, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 148, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 150, 2)).Date();
                        ETitulo.ValorRecebido = (TextoHelper.Substring(conteudoArquivo, 253, 13)).Decimal() / 100;
                        ETitulo.Juros = (TextoHelper.Substring(conteudoArquivo, 266, 13)).Decimal() / 100;
                        ETitulo.Multa = 0;
                        ETitulo.Desconto = (TextoHelper.Substring(conteudoArquivo, 240, 13)).Decimal() / 100;
                        ETitulo.DataPagamento = (TextoHelper.Substring(conteudoArquivo, 110, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 112, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 114, 2)).Date();
                        // DataOcorrencia is copied before the next test can null DataPagamento.
                        // Every entry therefore keeps its occurrence date, while only codes 06 and
                        // 08 keep a payment date.
                        ETitulo.DataOcorrencia = ETitulo.DataPagamento;
                        if ((TextoHelper.Substring(conteudoArquivo, 108, 2) != "06") && (TextoHelper.Substring(conteudoArquivo, 108, 2) != "08"))
                            ETitulo.DataPagamento = null;

                        // For code 28, the amount in the received field moves into Valor and
                        // ValorRecebido is reset to zero.
                        if (TextoHelper.Substring(conteudoArquivo, 108, 2) == "28")
                        {
                            ETitulo.Valor = ETitulo.ValorRecebido;
                            ETitulo.ValorRecebido = 0;
                        }

                        // The entry is listed before the write-off test, so records outside the
                        // liquidation codes are still returned, only without the Baixa fields.
                        ETitulos.Add(ETitulo);
                        #endregion
                        if (!ECodigosLiq.CodigosLiquidacao400.Contains(TextoHelper.Substring(conteudoArquivo, 108, 2)))
                            continue;

                        #region Baixa
                        if ((TextoHelper.Substring(conteudoArquivo, 108, 2) == "06") || (TextoHelper.Substring(conteudoArquivo, 108, 2) == "08"))
                        {
                            // The paid value reads the same field as ValorRecebido; the division
                            // by 100 is skipped when it is zero.
                            valorPago = ConversorHelper.Decimal(TextoHelper.Substring(conteudoArquivo, 253, 13));

                            if (valorPago > 0)
                                valorPago = valorPago / 100;

                            // The credit date reuses the occurrence date with a four-digit year,
                            // so "150324" at offset 110 gives "15/03/2024".
                            dtCredito = TextoHelper.Substring(conteudoArquivo, 110, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 112, 2) + "/" + "20" + TextoHelper.Substring(conteudoArquivo, 114, 2);

                            try
                            {
                                var dtVerificacao = ConversorHelper.Date(dtCredito);
                                // The code treats DateTime.MinValue as an unparseable date. That
                                // case and any exception both fall back to today's date; otherwise
                                // the date is rewritten as dd/MM/yyyy for the three date fields
                                // below.
                                if (dtVerificacao == DateTime.MinValue)
                                    dtCredito = System.DateTime.Now.ToString("dd/MM/yyyy");
                                else
                                    dtCredito = dtVerificacao.ToString("dd/MM/yyyy");
                            }
                            catch (Exception)
                            {
                                dtCredito = System.DateTime.Now.ToString("dd/MM/yyyy");
                            }

                            ETitulo.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(conteudoArquivo, 108, 2).Int());
                            ETitulo.DataCredito = dtCredito.Date();
                            ETitulo.DataPagamentoBoleto = dtCredito.Date();
                            ETitulo.DataTarifa = dtCredito.Date();
                            ETitulo.ValorPago = valorPago;
                            ETitulo.Baixa = true;
                        }
                        #endregion
                    }
                }
            }

            return ETitulos;
        }

        /// <summary>
        /// Maps the two write-off codes to their labels; any other code yields an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 06: // LIQUIDAÇÃO
                    return "Liquidação Normal";
                case 08: // LIQUIDAÇÃO EM CARTÓRIO
                    return "Liquidação em Cartório";
            }

            return string.Empty;
        }
    }
}
