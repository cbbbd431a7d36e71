/*
 * Reads a CNAB 240 return file at FiltrosParamentros.DiretorioArquivo and turns it into MV_Titulos
 * records in two loaders that each open the file themselves, three full reads in all. Carregar
 * first takes one record per T/U segment pair from CarregarRetornoBoleto, with settlement (baixa)
 * fields added when the occurrence code is a liquidation code. It then appends fee-only records
 * from CarregarRetornoTarifa. Lines are told apart by the segment letter at offset 13 and the
 * occurrence code at offsets 15–16, and every amount is read as whole cents and divided by 100.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Util;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class Santander : BancosBase
    {
        /// <summary>
        /// The returned list holds the title records first and then the fee records, in file order
        /// within each group.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            var titulos = new List<MV_Titulos>();
            titulos.AddRange(CarregarRetornoBoleto());
            titulos.AddRange(CarregarRetornoTarifa());
            return titulos;
        }

        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            var titulos = new List<MV_Titulos>();
            // A U segment that appears before any T segment fills in and adds this placeholder
            // instance.
            var titulo = new MV_Titulos();

            var linha = string.Empty;
            // These are declared outside the loop: tarifa carries a T segment's fee to the U
            // segment that follows it, and the baixa values keep their last assignment between
            // lines.
            decimal tarifa = 0;
            decimal valorPagoBaixa = 0;
            var dataCredito = string.Empty;
            // Builds the accepted liquidation codes from the configured codes, with "06" and "17"
            // passed as the 240 list; later steps read only CodigosLiquidacao240.
            var codigosLiquidacao = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string>{ "06", "17" }, null);
            using (var leitura = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (leitura.BaseStream.CanRead)
                {
                    // A null ReadLine marks the end of the file and is the only way the loop ends.
                    linha = leitura.ReadLine();
                    if (linha == null)
                        break;

                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        #region  T - Registro detalhe
                        // Each T segment starts a new record, so the U segment after it fills in
                        // this instance. The due date is put together as dd/MM/yyyy from the day,
                        // month and four-digit year fields at offsets 69, 71 and 73.
                        titulo = new MV_Titulos
                        {
                            OcorrenciaCodigoRetorno = TextoHelper.Substring(linha, 15, 2),
                            OcorrenciaCodigoMotivo = TextoHelper.Substring(linha, 208, 2),
                            Layout = Layout.CNAB_240,
                            Numero = TextoHelper.Substring(linha, 54, 15).Trim(),
                            NossoNumero = TextoHelper.Substring(linha, 40, 13).Trim(),
                            Cliente = TextoHelper.Substring(linha, 143, 40).Trim(),
                            Valor = TextoHelper.Substring(linha, 77, 15).Decimal()/100,
                            DataVencimento = (TextoHelper.Substring(linha, 69, 2) + "/" + TextoHelper.Substring(linha, 71, 2) + "/" + TextoHelper.Substring(linha, 73, 4)).Date(),
                        };
                        // The fee sits in the T segment but is only stored when the U segment
                        // closes the record, so a field of 250 becomes 2.50 in ValorTarifa.
                        tarifa = TextoHelper.Substring(linha, 193, 15).Decimal()/100;
                        #endregion
                    }

                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        #region  U - Prosseguimento do registro detalhe
                        // Completes the record opened by the latest T segment. This layout carries
                        // no fine field, so Multa is forced to 0.
                        titulo.ValorRecebido = TextoHelper.Substring(linha, 77, 15).Decimal() / 100;
                        titulo.Juros = TextoHelper.Substring(linha, 17, 15).Decimal() / 100;
                        titulo.Multa = 0;
                        titulo.Desconto = TextoHelper.Substring(linha, 32, 15).Decimal() / 100;
                        // The payment date comes from offsets 137–144 and is copied to
                        // DataOcorrencia before it may be cleared, so the occurrence date survives
                        // even for non-payment codes.
                        titulo.DataPagamento = (TextoHelper.Substring(linha, 137, 02) + "/" + TextoHelper.Substring(linha, 139, 02) + "/" + TextoHelper.Substring(linha, 141, 04)).Date();
                        titulo.DataOcorrencia = titulo.DataPagamento;

                        // Apenas os abaixo tem data de pagamento
                        if (TextoHelper.Substring(linha, 15, 2).Int() != 06 && TextoHelper.Substring(linha, 15, 2).Int() != 17)
                            titulo.DataPagamento = null;
                        // The fee from the preceding T segment is attached here, and the record is
                        // added before the liquidation filter, so every T/U pair is returned
                        // whatever its code.
                        titulo.ValorTarifa   = tarifa;
                        titulos.Add(titulo);
                        #endregion
                    }
                    // Headers, trailers and segments other than T and U stop here and never reach
                    // the baixa step.
                    if (TextoHelper.Substring(linha, 13, 1) != "T" && TextoHelper.Substring(linha, 13, 1) != "U")
                        continue;

                    // Left-padding keeps a one-character code comparable with the two-digit list,
                    // e.g. "6" is matched as "06". Codes outside the list leave the record without
                    // baixa data.
                    if (!codigosLiquidacao.CodigosLiquidacao240.Contains(TextoHelper.Substring(linha, 15, 2).PadLeft(2, '0')))
                        continue;

                    //Tarifa
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                        continue;

                    #region  Baixa
                    if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        // Reads the same paid-amount field as ValorRecebido. Dividing only when
                        // positive leaves a zero unchanged, and 15000 becomes 150.00.
                        valorPagoBaixa = TextoHelper.Substring(linha, 77, 15).Decimal();
                        if (valorPagoBaixa > 0)
                            valorPagoBaixa = valorPagoBaixa / 100;

                        // The credit date is read from offsets 145–152, and an all-zero field is
                        // replaced with today's date.
                        dataCredito = TextoHelper.Substring(linha, 145, 02) + "/" + TextoHelper.Substring(linha, 147, 02) + "/" + TextoHelper.Substring(linha, 149, 04);
                        if (dataCredito == "00/00/0000")
                            dataCredito = DateTime.Now.ToString("dd/MM/yyyy");
                    }


                    // These baixa fields are written to the record that was already added at the U
                    // step above.
                    titulo.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(linha, 15, 2).Int());
                    titulo.DataCredito = dataCredito.Date();
                    // When the payment date reads as DateTime.MinValue, the credit date takes its
                    // place as the slip payment date.
                    titulo.DataPagamentoBoleto = titulo.DataPagamento.Date() == DateTime.MinValue ? titulo.DataCredito : titulo.DataPagamento.Date();
                    titulo.DataTarifa = titulo.DataCredito;
                    titulo.ValorPago = valorPagoBaixa;
                    titulo.Baixa = true;
                    #endregion
                }
            }
            return titulos;
        }

        /// <summary>
        /// Finds fees that must be posted on their own, apart from the baixa. The first pass lists
        /// the "nosso número" values whose T segment has a baixa movement code. The second pass
        /// emits one fee record per T/U pair outside that list.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            var titulos = new List<MV_Titulos>();
            var linha = string.Empty;
            var nossoNumero = string.Empty;
            var numeroDocumento = string.Empty;
            var dataTarifa = string.Empty;
            var data = string.Empty;
            var ocorrenciaBaixa = string.Empty;
            decimal tarifa = 0.00m;
            // Holds the trimmed "nosso número" of every T segment whose code is in
            // Arquivos.CodigosMovimentoBaixa(); duplicates are kept as they appear.
            var titulosBaixa = new List<string>();
            // Set on each T segment and read by the U segment after it, so it decides whether that
            // pair produces a fee record.
            var tarifaPago = false;

            using (var leitura = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                #region  Retorna Títulos pago ou baixado 240
                while (leitura.BaseStream.CanRead)
                {
                    linha = leitura.ReadLine();
                    if (linha == null)
                        break;

                    // Only T segments are checked, because the movement code at offsets 15–16 is
                    // compared in the same way for every line.
                    if (TextoHelper.Substring(linha, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linha, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linha, 40, 13).Trim();
                        titulosBaixa.Add(nossoNumero);
                        nossoNumero = string.Empty;
                    }
                }
                #endregion
            }

            // A second reader starts again from the beginning, so the baixa list is complete
            // before any fee is judged.
            using (var leitura = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (leitura.BaseStream.CanRead)
                {
                    linha = leitura.ReadLine();
                    if (linha == null)
                        break;

                    #region  Data crédito 240
                    // Lines with "0" at offset 7 provide a fallback date at offsets 143–150. A
                    // zero or blank date clears the fallback to an empty string.
                    if (TextoHelper.Substring(linha, 7, 1) == "0")
                    {
                        var dt = TextoHelper.Substring(linha, 143, 02) + "/" + TextoHelper.Substring(linha, 145, 02) + "/" + TextoHelper.Substring(linha, 147, 04);
                        data = dt != "00/00/0000" && dt != "  /  /    " ? data = dt : data = string.Empty;
                    }
                    #endregion
                    ocorrenciaBaixa = TextoHelper.Substring(linha, 15, 2);

                    #region  Registro detalhe 240
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                    {
                        // A listed title skips its fee here, because its fee goes out with the
                        // baixa. Code "28" is the exception, so a listed title still gets a fee
                        // record on a "28" line.
                        nossoNumero = TextoHelper.Substring(linha, 40, 13).Trim();
                        //Baixados e pagos são lançados na baixa
                        if (titulosBaixa.Contains(nossoNumero) && ocorrenciaBaixa != "28")
                            tarifaPago = true;
                        else
                        {
                            numeroDocumento = TextoHelper.Substring(linha, 54, 15).Trim();
                            // Kept in raw cents; the division by 100 happens only when the record
                            // is emitted.
                            tarifa = TextoHelper.Substring(linha, 193, 15).Decimal();
                            tarifaPago = false;
                        }
                    }
                    else if (TextoHelper.Substring(linha, 13, 1) == "U")
                    {
                        if (!tarifaPago)
                        {
                            // The fee date comes from the U segment. If it is zero or blank, the
                            // header fallback is used, and if that is empty too, today's date.
                            dataTarifa = TextoHelper.Substring(linha, 137, 02) + "/" + TextoHelper.Substring(linha, 139, 02) + "/" + TextoHelper.Substring(linha, 141, 04);
                            if (dataTarifa == "00/00/0000" || dataTarifa == "  /  /    ")
                                dataTarifa = string.Empty;
                            else
                                dataTarifa = dataTarifa;

                            if (dataTarifa == "")
                                dataTarifa = data;

                            if (dataTarifa == "")
                                dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                            // Adds the U segment amount at offset 107 to the T fee, so 150 + 50 =
                            // 200 cents, which becomes 2.00 below.
                            tarifa += TextoHelper.Substring(linha, 107, 15).Decimal();
                        }
                    }
                    #endregion

                    // A T line never emits on its own; the pair is emitted on the next line that
                    // is not a T segment, normally its U segment.
                    if (TextoHelper.Substring(linha, 13, 1) == "T")
                        continue;

                    // A zero total or a title settled through baixa produces no record. In that
                    // case tarifa and the document number are left as they were, to be overwritten
                    // by the next T segment.
                    if (tarifa == 0 || tarifaPago)
                        continue;

                    tarifa = tarifa/100;

                    titulos.Add(new MV_Titulos
                    {
                        Tarifa = true,
                        Numero = numeroDocumento,
                        NossoNumero = nossoNumero,
                        ValorTarifa = tarifa,
                        DataTarifa = dataTarifa.Date()
                    });

                    // These are cleared after each emitted record so the next pair starts from
                    // zero.
                    nossoNumero = string.Empty;
                    numeroDocumento = string.Empty;
                    tarifa = 0;
                }                
            }
            return titulos;
        }

        /// <summary>
        /// Only codes 6 and 17 get a description, and any other code gives an empty string,
        /// including extra configured liquidation codes.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 6:
                    return "Liquidação";
                case 17:
                    return "Liquidação após baixa ou liquidação título não registrado";
                default:
                    return string.Empty;
            }
        }
    }
}
