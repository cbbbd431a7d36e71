/*
 * Turns a CNAB 240 return file into title records. Carregar appends fee records from
 * CarregarRetornoTarifa after the T/U title records from CarregarRetornoBoleto, and each loader
 * reads the file at FiltrosParamentros.DiretorioArquivo on its own. In the title pass, the first
 * line of the file decides which offsets hold the discount and payment date for the whole file:
 * "RDS" at offset 32 moves them from 32 and 137 to 47 and 122. Both loaders read the nosso número
 * from offset 45 with length 11, so their records match.
 */
using Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades;
using Jalritor.Boleto.Cobranca.Retorno.Entidades;
using System;
using System.Collections.Generic;
using System.IO;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos
{
    public class HSBC : BancosBase
    {
        /// <summary>
        /// Title records come first and fee records after, each in file order.
        /// </summary>
        public override List<MV_Titulos> Carregar()
        {
            List<MV_Titulos> registrosRetornoBoleto = new List<MV_Titulos>();
            registrosRetornoBoleto.AddRange(CarregarRetornoBoleto());
            registrosRetornoBoleto.AddRange(CarregarRetornoTarifa());
            return registrosRetornoBoleto;
        }

        /// <summary>
        /// Pairs each T segment with the U segment after it into one title and adds it on the U
        /// line. The liquidation step then runs on that same U line when its code is in the list.
        /// No line-length check is made, so every line passes through both switches.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoBoleto()
        {
            List<MV_Titulos> registros = new List<MV_Titulos>();
            MV_Titulos registroCNAB = new MV_Titulos();
            string linhaArquivo = string.Empty;
            string textoData = string.Empty;
            // T-segment fee, held until the U line stores it in ValorTarifa.
            decimal tarifaTemporaria = 0;
            decimal decValorPago = 0;
            // Layout flag for the whole file: 1 when the first line has "RDS" at offset 32,
            // otherwise 0. It is set once and read by both U-line branches.
            int falta = 0;
            // Line counter; only its zero value is used, so the layout check runs on the first
            // line alone.
            int ifalta = 0;
            // "06" and "17" go in as the CNAB 240 list argument together with the configured
            // codes; only CodigosLiquidacao240 of the result is used.
            Entidades.MV_CodigosLiquidacao paramRetorno = Arquivos.RetornaCodigosLiquidacao(FiltrosParamentros.CodigosLiquidacao, new List<string>() { "06", "17" }, null);

            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                // The loop ends through the null check on ReadLine at end of file.
                while (sr.BaseStream.CanRead)
                {
                    linhaArquivo = sr.ReadLine();
                    if (linhaArquivo == null) { break; }

                    if (ifalta == 0)
                    {
                        if (TextoHelper.Substring(linhaArquivo, 32, 3) == "RDS") falta = 1;
                        else falta = 0;
                    }

                    ifalta++;

                    switch (TextoHelper.Substring(linhaArquivo, 13, 1))
                    {
                        case "T":
                            // A new instance per T line, so no field of the previous title carries
                            // over.
                            registroCNAB = new MV_Titulos();
                            registroCNAB.OcorrenciaCodigoRetorno = TextoHelper.Substring(linhaArquivo, 15, 2);
                            registroCNAB.OcorrenciaCodigoMotivo = TextoHelper.Substring(linhaArquivo, 213, 2);
                            registroCNAB.Layout = Layout.CNAB_240;
                            registroCNAB.Cliente = TextoHelper.Substring(linhaArquivo, 148, 40).Trim();
                            registroCNAB.Numero = TextoHelper.Substring(linhaArquivo, 58, 15).Trim();
                            // CarregarRetornoTarifa reads the same slice, so its nosso números
                            // match these titles.
                            registroCNAB.NossoNumero = TextoHelper.Substring(linhaArquivo, 45, 11).Trim();
                            // Whole cents divided by 100: 000000000012345 gives 123.45.
                            registroCNAB.Valor = TextoHelper.Substring(linhaArquivo, 81, 15).Decimal() / 100;
                            registroCNAB.DataVencimento = (TextoHelper.Substring(linhaArquivo, 73, 2) + "/" + TextoHelper.Substring(linhaArquivo, 75, 2) + "/" + TextoHelper.Substring(linhaArquivo, 77, 4)).Date();
                            tarifaTemporaria = TextoHelper.Substring(linhaArquivo, 198, 15).Decimal() / 100;
                            break;

                        case "U":
                            registroCNAB.ValorRecebido = TextoHelper.Substring(linhaArquivo, 77, 15).Decimal() / 100;
                            registroCNAB.Juros = TextoHelper.Substring(linhaArquivo, 17, 15).Decimal() / 100;
                            registroCNAB.Multa = 0;
                            // With falta 1, the discount and payment date come from offsets 47 and
                            // 122 instead of 32 and 137.
                            if (falta == 1)
                            {
                                registroCNAB.Desconto = TextoHelper.Substring(linhaArquivo, 47, 15).Decimal() / 100;
                                registroCNAB.DataPagamento = (TextoHelper.Substring(linhaArquivo, 122, 2) + "/" + TextoHelper.Substring(linhaArquivo, 124, 2) + "/" + TextoHelper.Substring(linhaArquivo, 126, 4)).Date();
                            }
                            else
                            {
                                registroCNAB.Desconto = TextoHelper.Substring(linhaArquivo, 32, 15).Decimal() / 100;
                                registroCNAB.DataPagamento = (TextoHelper.Substring(linhaArquivo, 137, 2) + "/" + TextoHelper.Substring(linhaArquivo, 139, 2) + "/" + TextoHelper.Substring(linhaArquivo, 141, 4)).Date();
                            }
                            registroCNAB.DataOcorrencia = registroCNAB.DataPagamento;
                            // When the chosen date converts to DateTime.MinValue, the occurrence
                            // date falls back to offset 137, which for falta 0 is the slice
                            // already read.
                            if (registroCNAB.DataOcorrencia.Date() == DateTime.MinValue) registroCNAB.DataOcorrencia = (TextoHelper.Substring(linhaArquivo, 137, 2) + "/" + TextoHelper.Substring(linhaArquivo, 139, 2) + "/" + TextoHelper.Substring(linhaArquivo, 141, 4)).Date();
                            // Only codes 6 and 17 keep DataPagamento. DataOcorrencia was copied
                            // first, so it keeps its value.
                            if (TextoHelper.Substring(linhaArquivo, 15, 2).Int() != 6 && TextoHelper.Substring(linhaArquivo, 15, 2).Int() != 17) registroCNAB.DataPagamento = null;

                            // Quando é entrada confirmada devo mover o valor
                            if (TextoHelper.Substring(linhaArquivo, 15, 2) == "28")
                            {
                                // ValorRecebido is already scaled, so the move needs no division.
                                registroCNAB.Valor = registroCNAB.ValorRecebido;
                                registroCNAB.ValorRecebido = 0;
                            }

                            registroCNAB.ValorTarifa = tarifaTemporaria;
                            // A U line that comes before any T line fills the instance created at
                            // the start of the method.
                            registros.Add(registroCNAB);
                            break;
                        default:
                            break;
                    }

                    // Carrega ValorPago caso exista no parâmetro Retorno
                    if (!paramRetorno.CodigosLiquidacao240.Contains(TextoHelper.Substring(linhaArquivo, 15, 2).PadLeft(2, '0')))
                    {
                        // Não muda o valor para Entrada incluida ou Liquidação de título não registrado
                        continue;
                    }
                    else
                    {
                        // Only U lines carry on; T lines and other segments with a liquidation
                        // code are skipped by continue.
                        switch (TextoHelper.Substring(linhaArquivo, 13, 1))
                        {
                            case "T":
                                continue;
                            case "U":
                                // Same cents rule; a zero field stays 0.
                                decValorPago = TextoHelper.Substring(linhaArquivo, 77, 15).Decimal();
                                if (decValorPago > 0) decValorPago /= 100;

                                // The credit date depends on falta first. For falta 0, an
                                // EmpresaAtiva of 132 reads it from offset 145 and any other value
                                // reads it from offset 137.
                                if (falta == 1)
                                    textoData = TextoHelper.Substring(linhaArquivo, 122, 2) + "/" + TextoHelper.Substring(linhaArquivo, 124, 2) + "/" + TextoHelper.Substring(linhaArquivo, 126, 4);
                                else
                                {
                                    if (FiltrosParamentros.EmpresaAtiva == 132) 
                                        textoData = TextoHelper.Substring(linhaArquivo, 145, 2) + "/" + TextoHelper.Substring(linhaArquivo, 147, 2) + "/" + TextoHelper.Substring(linhaArquivo, 149, 4);
                                    else
                                        textoData = TextoHelper.Substring(linhaArquivo, 137, 2) + "/" + TextoHelper.Substring(linhaArquivo, 139, 2) + "/" + TextoHelper.Substring(linhaArquivo, 141, 4);
                                }
                                // Only an all-zero date is replaced by today; a blank one is kept
                                // as read.
                                if (textoData == "00/00/0000") textoData = DateTime.Now.ToString("dd/MM/yyyy");

                                break;
                            default:
                                continue;
                        }
                        // The code is used as an integer: "06" gives 6 and "Liquidação", 17 gets
                        // its own text, and other codes give an empty string.
                        registroCNAB.TipoRetorno = RetornaTipoRetorno(TextoHelper.Substring(linhaArquivo, 15, 2).Int());
                        registroCNAB.DataCredito = textoData.Date();
                        // Prefers the occurrence date and takes the credit date only when the
                        // occurrence date converted to DateTime.MinValue.
                        if (registroCNAB.DataOcorrencia.Date() == DateTime.MinValue) registroCNAB.DataPagamentoBoleto = textoData.Date();
                        else registroCNAB.DataPagamentoBoleto = registroCNAB.DataOcorrencia.Date();
                        // The fee date is the credit date.
                        registroCNAB.DataTarifa = textoData.Date();
                        registroCNAB.ValorPago = decValorPago;
                        // Baixa is set only here, so titles whose code is not in the liquidation
                        // list keep their default.
                        registroCNAB.Baixa = true;
                    }
                }
            }
            return registros;
        }

        /// <summary>
        /// The first pass collects the nosso números of T lines whose code is in
        /// Arquivos.CodigosMovimentoBaixa(). The second pass emits a fee record for each title not
        /// in that list, or whose T code is "28". Each fee is the T amount at offset 198 plus the U
        /// amount at offset 107. It is dated by the U occurrence date, then the latest header date,
        /// then today.
        /// </summary>
        private List<MV_Titulos> CarregarRetornoTarifa()
        {
            List<MV_Titulos> registrosReturnTarifa = new List<MV_Titulos>();
            string linhaarquivo = String.Empty;
            string nossoNumero = String.Empty;
            string numeroDocumento = String.Empty;
            string dataTarifa = String.Empty;
            string dataTarifaTemp = String.Empty;
            decimal valorTarifa = 0;
            string codOcorrencia = String.Empty;
            // Filled in the first pass and only read in the second.
            List<string> listaTarifada = new List<string>();
            // True means the current title's fee is skipped; it holds until the next T line sets
            // it again.
            bool addTarifa = false;
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linhaarquivo = sr.ReadLine();
                    if (linhaarquivo == null) { break; }

                    if (TextoHelper.Substring(linhaarquivo, 13, 1) == "T" && Arquivos.CodigosMovimentoBaixa().Contains(TextoHelper.Substring(linhaarquivo, 15, 2)))
                    {
                        nossoNumero = TextoHelper.Substring(linhaarquivo, 45, 11).Trim();
                        listaTarifada.Add(nossoNumero);
                        nossoNumero = String.Empty;
                    }
                }
            }
            using (StreamReader sr = new StreamReader(FiltrosParamentros.DiretorioArquivo))
            {
                while (sr.BaseStream.CanRead)
                {
                    linhaarquivo = sr.ReadLine();
                    if (linhaarquivo == null) { break; }

                    // Lines with "0" at offset 7 give the fallback date at offset 143, which every
                    // later title uses until it is replaced.
                    if (TextoHelper.Substring(linhaarquivo, 7, 1) == "0")
                    {
                        string data = TextoHelper.Substring(linhaarquivo, 143, 2) + "/" + TextoHelper.Substring(linhaarquivo, 145, 2) + "/" + TextoHelper.Substring(linhaarquivo, 147, 4);
                        if (data != "00/00/0000" && data != "  /  /    ")
                            dataTarifaTemp = data;
                        else
                            dataTarifaTemp = string.Empty;
                    }

                    codOcorrencia = TextoHelper.Substring(linhaarquivo, 15, 2);

                    switch (TextoHelper.Substring(linhaarquivo, 13, 1))
                    {
                        case "T":
                            nossoNumero = TextoHelper.Substring(linhaarquivo, 45, 11).Trim();
                            // Titles in the collected list are skipped unless this T line's code
                            // is "28".
                            if (!listaTarifada.Contains(nossoNumero) || codOcorrencia == "28")
                            {
                                numeroDocumento = TextoHelper.Substring(linhaarquivo, 58, 15).Trim();
                                // Kept in cents. The T line ends in continue, so the record is
                                // built on the next U line.
                                valorTarifa = TextoHelper.Substring(linhaarquivo, 198, 15).Decimal();
                                addTarifa = false;
                            }
                            else
                            {
                                addTarifa = true;
                            }
                            continue;

                        case "U":
                            if (!addTarifa)
                            {
                                string dataPagamento = TextoHelper.Substring(linhaarquivo, 137, 2) + "/" + TextoHelper.Substring(linhaarquivo, 139, 2) + "/" + TextoHelper.Substring(linhaarquivo, 141, 4);
                                if (dataPagamento == "00/00/0000" || dataPagamento == "  /  /    ")
                                    dataTarifa = string.Empty;
                                else
                                    dataTarifa = dataPagamento;

                                // If the U date is all zeros and a header date was seen, the
                                // header date is used; with neither, today's date is used.
                                if (dataTarifa == "") dataTarifa = dataTarifaTemp;
                                if (dataTarifa == "") dataTarifa = DateTime.Now.ToString("dd/MM/yyyy");

                                // Adds to the T amount: 150 plus 50 gives 200 cents, emitted as
                                // 2.00.
                                valorTarifa += TextoHelper.Substring(linhaarquivo, 107, 15).Decimal();
                            }
                            break;
                        default:
                            break;
                    }

                    // A zero total or a skipped title emits nothing.
                    if (valorTarifa == 0 | addTarifa) { continue; }

                    else
                    {
                        // Cents become a currency amount once, just before the record is built.
                        valorTarifa = valorTarifa / 100;
                        registrosReturnTarifa.Add(new MV_Titulos()
                        {
                            Tarifa = true,
                            Numero = numeroDocumento,
                            NossoNumero = nossoNumero,
                            ValorTarifa = valorTarifa,
                            DataTarifa = dataTarifa.Date()
                        });
                        // dataTarifa is not reset; the next U line recomputes it.
                        nossoNumero = String.Empty;
                        numeroDocumento = String.Empty;
                        valorTarifa = 0;
                    }
                }
            }
            return registrosReturnTarifa;
        }

        /// <summary>
        /// Maps the integer code to a description. Only 6, 9 and 17 have one; all other codes give
        /// an empty string.
        /// </summary>
        private string RetornaTipoRetorno(int codTipoRetorno)
        {
            switch (codTipoRetorno)
            {
                case 06: return "Liquidação";
                case 09: return "Baixa";
                case 17: return "Liquidação após baixa ou liquidação título não registrado";
                default: return string.Empty;
            }
        }
    }
}
