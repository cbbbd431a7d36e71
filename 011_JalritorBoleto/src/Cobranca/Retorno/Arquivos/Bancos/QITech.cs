/*
 * Parses a CNAB 400 return file into MV_Titulos entries and completes the write-off data for
 * records with codes 06 or 15. The flow matches the Pine reader, but the field offsets differ and
 * no occurrence code is skipped. Carregar delegates to CarregarRetornoBoleto, which reads
 * FiltrosParamentros.DiretorioArquivo one line at a time and keeps only 400-character transaction
 * records. For write-off records, the credit date comes from its own field. The occurrence date
 * and then today's date serve as fallbacks, and DataPagamentoBoleto prefers the occurrence date.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class QITech : BancosBase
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
            // Write-off needs the occurrence code to be in CodigosLiquidacao400 and also to be 06
            // or 15. CodigosLiquidacao400 is built from the configured
            // FiltrosParamentros.CodigosLiquidacao and this literal list.
            MV_CodigosLiquidacao ECodigosLiq = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao
                                                                                  , null
                                                                                  , new List<string>() { "06", "15" });
            using (var Arquivo = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (Arquivo.BaseStream.CanRead)
                {
                    conteudoArquivo = Arquivo.ReadLine();

                    if (conteudoArquivo == null)
                        break;

                    // NUL characters are removed first so that a NUL-padded record still passes
                    // the exact 400-length test.
                    conteudoArquivo = conteudoArquivo.Replace(Convert.ToChar(0).ToString(), "");

                    if (conteudoArquivo.Length == 400) // Layout 400
                    {
                        #region Layout 400
                        // Only records whose first character parses to 1 become entries. Unlike
                        // Pine, code 01 is not skipped here.
                        if (TextoHelper.Substring(conteudoArquivo, 0, 1).Int() != 1) // 1 = TRANSACAO
                            continue;

                        ETitulo = new MV_Titulos();

                        ETitulo.OcorrenciaCodigoRetorno = TextoHelper.Substring(conteudoArquivo, 108, 2);
                        // The motive code sits at offset 318 in this layout, not at 377 as in
                        // Pine.
                        ETitulo.OcorrenciaCodigoMotivo = TextoHelper.Substring(conteudoArquivo, 318, 2);
                        ETitulo.Layout = Layout.CNAB_400;
                        ETitulo.Numero = TextoHelper.Substring(conteudoArquivo, 116, 10).Trim();
                        // NossoNumero is 12 characters at offset 70, trimmed of padding.
                        ETitulo.NossoNumero = TextoHelper.Substring(conteudoArquivo, 70, 12).Trim();
                        // Amounts are 13 digits in cents, so "0000000012345" gives 123.45.
                        ETitulo.Valor = TextoHelper.Substring(conteudoArquivo, 152, 13).Decimal() / 100;
                        // Due and occurrence dates are assembled as dd/MM/yy. For example,
                        // "150324" gives "15/03/24".
                        ETitulo.DataVencimento = (TextoHelper.Substring(conteudoArquivo, 146, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 148, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 150, 2)).Date();
                        ETitulo.ValorRecebido = (TextoHelper.Substring(conteudoArquivo, 253, 13)).Decimal() / 100;
                        ETitulo.Juros = (TextoHelper.Substring(conteudoArquivo, 266, 13)).Decimal() / 100;
                        ETitulo.Multa = 0;
                        ETitulo.Desconto = (TextoHelper.Substring(conteudoArquivo, 240, 13)).Decimal() / 100;
                        ETitulo.DataPagamento = (TextoHelper.Substring(conteudoArquivo, 110, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 112, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 114, 2)).Date();
                        // The occurrence date is copied before DataPagamento may be nulled.
                        // Entries with codes other than 06 and 15 therefore still carry
                        // DataOcorrencia.
                        ETitulo.DataOcorrencia = ETitulo.DataPagamento;
                        if ((TextoHelper.Substring(conteudoArquivo, 108, 2) != "06") && (TextoHelper.Substring(conteudoArquivo, 108, 2) != "15"))
                            ETitulo.DataPagamento = null;

                        // For code 28, the received amount is moved into Valor and ValorRecebido
                        // becomes zero.
                        if (TextoHelper.Substring(conteudoArquivo, 108, 2) == "28")
                        {
                            ETitulo.Valor = ETitulo.ValorRecebido;
                            ETitulo.ValorRecebido = 0;
                        }

                        // Every transaction record is listed here, including those that then fail
                        // the liquidation-code test and get no write-off fields.
                        ETitulos.Add(ETitulo);
                        #endregion
                        if (!ECodigosLiq.CodigosLiquidacao400.Contains(TextoHelper.Substring(conteudoArquivo, 108, 2)))
                            continue;

                        #region Baixa
                        if ((TextoHelper.Substring(conteudoArquivo, 108, 2) == "06") || (TextoHelper.Substring(conteudoArquivo, 108, 2) == "15"))
                        {
                            // Paid value reads the same offset as ValorRecebido; zero is left as
                            // is rather than divided.
                            valorPago = ConversorHelper.Decimal(TextoHelper.Substring(conteudoArquivo, 253, 13));

                            if (valorPago > 0)
                                valorPago = valorPago / 100;

                            // The credit date year is prefixed with "20"; a zero or blank field
                            // becomes "00/00/2000" or "  /  /20  ", and both fall back to the
                            // occurrence date.
                            dtCredito = TextoHelper.Substring(conteudoArquivo, 295, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 297, 2) + "/" + "20" + TextoHelper.Substring(conteudoArquivo, 299, 2);

                            // For example, "000000" at offset 295 yields "00/00/2000", which is
                            // replaced by the occurrence date. Occurrence field "150324" at offset
                            // 110 thus becomes "15/03/2024".
                            if ((dtCredito == "00/00/2000") || (dtCredito == "  /  /20  "))
                                dtCredito = TextoHelper.Substring(conteudoArquivo, 110, 2) + "/" + TextoHelper.Substring(conteudoArquivo, 112, 2) + "/" + "20" + TextoHelper.Substring(conteudoArquivo, 114, 2);

                            try
                            {
                                var dtVerificacao = ConversorHelper.Date(dtCredito);
                                // A result of DateTime.MinValue, or an exception from conversion,
                                // falls back to today's date. A valid date is normalised to
                                // dd/MM/yyyy.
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
                            // DataPagamentoBoleto prefers DataOcorrencia, which was set from
                            // offset 110 before any nulling. The credit date stands in only when
                            // that occurrence date converts to DateTime.MinValue.
                            if (ConversorHelper.Date(ETitulo.DataOcorrencia) == DateTime.MinValue)
                                ETitulo.DataPagamentoBoleto = dtCredito.Date();
                            else
                                ETitulo.DataPagamentoBoleto = ConversorHelper.Date(ETitulo.DataOcorrencia);

                            // DataTarifa and DataCredito always receive the same normalised credit
                            // date.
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
        /// Labels the two write-off codes 06 and 15; other codes get an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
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
    }
}
