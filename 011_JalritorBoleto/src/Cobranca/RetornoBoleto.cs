/*
 * Reads a bank return file line by line and turns each T detail line, plus the U line after it,
 * into one MV_Retorno. The first 3 characters of the first line must equal NumeroBanco. After
 * that, any line whose character at index 13 is not T or U is skipped. A T line starts a new
 * record holding nosso número, document number, paid amount, due date and tariff at bank-specific
 * offsets. The U line that follows fills in the received amount, interest, discount and dates,
 * decides between movement and settlement, and adds the record to the list.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;
using Evvavex.Util;

namespace Jalritor.Boleto.Cobranca
{
    public class RetornoBoleto
    {
        /// <summary>
        /// An empty stream returns an empty list with no bank check. Disposing the StreamReader
        /// also closes StreamArquivo, so the caller cannot read that stream again.
        /// </summary>
        public List<MV_Retorno> CarregaRetorno(Stream StreamArquivo, int NumeroBanco)
        {
            if (StreamArquivo == null)
                throw new Exception("Não foi informado o arquivo de retorno para ser lido.");

            StreamReader sr = null;
            try
            {
                List<MV_Retorno> lista = new List<MV_Retorno>();
                // Kept across iterations so a U line completes the record its T line started. A T
                // line with no U after it never reaches the list.
                MV_Retorno retorno = new MV_Retorno();
                using (sr = new StreamReader(StreamArquivo))
                {
                    bool primeiraLinha = true;
                    string linha = string.Empty;
                    while ((linha = sr.ReadLine()) != null)
                    {
                        if (primeiraLinha)
                        {
                            int bancoRetorno = ConversorHelper.Int(linha.Substring(0, 3));
                            if (!NumeroBanco.Equals(bancoRetorno))
                                throw new Exception(string.Format("Banco informado para leitura do arquivo, não é o mesmo banco do arquivo. Banco: {0}", FuncoesHelper.DescricaoBanco(bancoRetorno)));

                            primeiraLinha = false;
                        }

                        // A line shorter than 14 characters makes Substring throw, and the catch
                        // below rethrows that as a wrapped exception.
                        if (!linha.Substring(13, 1).Equals("T") && !linha.Substring(13, 1).Equals("U"))
                            continue;

                        if (linha.Substring(13, 1).Equals("T"))
                        {
                            retorno = new MV_Retorno();
                            retorno.TipoRetorno = TipoRetorno.Movimentacao;
                            retorno.TipoRetornoDescricao = UtilBoleto.FuncoesHelper.DescricaoMovimentoRetorno(linha.Substring(15, 2), linha.Substring(213, 10), NumeroBanco);
                            // Banks 104, 237, 91, 136 and 756 read nosso número and document
                            // number at their own offsets and widths, and 91 and 136 also strip
                            // leading zeros. Any other bank reads a 20-character nosso número at
                            // index 37.
                            switch (NumeroBanco)
                            {
                                case 104:
                                    retorno.NossoNumero = linha.Substring(37, 20).Trim();
                                    retorno.Numero = linha.Substring(58, 11).Trim();
                                    break;
                                case 237:
                                    retorno.NossoNumero = linha.Substring(45, 12).Trim();
                                    retorno.Numero = linha.Substring(58, 15).Trim();
                                    break;
                                case 91:
                                case 136:
                                    retorno.NossoNumero = FormatHelper.RemoveZerosEsquerda(linha.Substring(38, 19).Trim());
                                    retorno.Numero = linha.Substring(58, 15).Trim();
                                    break;
                                case 756:
                                    retorno.NossoNumero = linha.Substring(37, 10).Trim();
                                    retorno.Numero = linha.Substring(58, 15).Trim();
                                    break;
                                default:
                                    retorno.NossoNumero = linha.Substring(37, 20).Trim();
                                    retorno.Numero = linha.Substring(58, 15).Trim();
                                    break;
                            }
                            // Amounts arrive in cents, so 000000000015075 becomes 150.75. The due
                            // date is rebuilt as day/month/year text from the 8 digits at index
                            // 73.
                            retorno.ValorPago = ConversorHelper.Decimal(linha.Substring(81, 15).Trim()) / 100;
                            retorno.DataVencimento = ConversorHelper.Date(string.Format("{0}/{1}/{2}", linha.Substring(73, 2), linha.Substring(75, 2), linha.Substring(77, 4)));
                            retorno.ValorTarifa = ConversorHelper.Decimal(linha.Substring(198, 15).Trim()) / 100;
                        }

                        if (linha.Substring(13, 1).Equals("U"))
                        {
                            int codigoMovimento = 0;
                            retorno.ValorRecebido = ConversorHelper.Decimal(linha.Substring(77, 15)) / 100;
                            retorno.ValorJuros = ConversorHelper.Decimal(linha.Substring(17, 15)) / 100;
                            // For bank 41 the interest is added to ValorRecebido, so 100.00
                            // received with 2.00 interest gives 102.00.
                            if (NumeroBanco == 41)
                            {
                                retorno.ValorRecebido += retorno.ValorJuros;
                            }
                            retorno.ValorMulta = decimal.Zero;
                            retorno.ValorDesconto = ConversorHelper.Decimal(linha.Substring(32, 15)) / 100;
                            retorno.DataOcorrencia = ConversorHelper.Date(string.Format("{0}/{1}/{2}", linha.Substring(137, 2), linha.Substring(139, 2), linha.Substring(141, 4)));
                            // A missing or DateTime.MinValue occurrence date falls back to today.
                            // The code checks below set it to null again for any code that is not
                            // a settlement.
                            if (retorno.DataOcorrencia == null || retorno.DataOcorrencia == DateTime.MinValue)
                                retorno.DataOcorrencia = DateTime.Now.Date;

                            retorno.DataCredito = ConversorHelper.Date(string.Format("{0}/{1}/{2}", linha.Substring(145, 2), linha.Substring(147, 2), linha.Substring(149, 4)));

                            // Code 28 moves the received amount into ValorPago and zeroes
                            // ValorRecebido. Because 28 is not a settlement code, DataOcorrencia
                            // then becomes null.
                            if (ConversorHelper.Int(linha.Substring(15, 2)) == 28)
                            {
                                retorno.ValorPago = retorno.ValorRecebido;
                                retorno.ValorRecebido = decimal.Zero;
                            }

                            codigoMovimento = ConversorHelper.Int(linha.Substring(15, 2));
                            // The settlement codes are 6 and 17, plus 9 for banks 91 and 136. Any
                            // other code clears DataOcorrencia and leaves TipoRetorno as
                            // Movimentacao. A settlement overwrites ValorPago with the U line's
                            // received amount and copies DataCredito into DataTarifa.
                            if (codigoMovimento != 6 && codigoMovimento != 17 &&
                                NumeroBanco != 91 && NumeroBanco != 136)
                            {
                                retorno.DataOcorrencia = null;
                            }
                            else if (codigoMovimento != 6 && codigoMovimento != 9 && codigoMovimento != 17 &&
                                (NumeroBanco == 91 || NumeroBanco == 136))
                            {
                                retorno.DataOcorrencia = null;
                            }
                            else
                            {
                                retorno.ValorPago = ConversorHelper.Decimal(linha.Substring(77, 15)) / 100;
                                retorno.DataTarifa = retorno.DataCredito;
                                retorno.TipoRetorno = TipoRetorno.Liquidacao;
                            }
                            // For bank 341 the T line's tariff is added back, so 100.00 paid with
                            // a 1.50 tariff gives 101.50. This applies to every code, whether or
                            // not it is a settlement.
                            if (NumeroBanco == 341) retorno.ValorPago = retorno.ValorPago + retorno.ValorTarifa;
                            lista.Add(retorno);
                        }
                    }
                }

                return lista;
            }
            catch (Exception erro)
            {
                // Keeps the original message and attaches the original exception as the inner one.
                // The finally block runs on both the success and the failure path.
                throw new Exception(erro.Message, erro);
            }
            finally
            {
                if (sr != null)
                {
                    sr.Close();
                    sr.Dispose();
                }
            }
        }
    }
}
