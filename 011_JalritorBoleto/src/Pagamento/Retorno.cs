/*
 * Reads a CNAB 240 payment return file line by line and turns each segment J detail into a Retorno
 * entity. The first line is checked as the file header: its bank code must match numeroBanco,
 * position 142 must not hold "1" (the value the remittance header writes there), and its date
 * becomes DataOcorrencia for every entry. Lines that are not J, and J52 lines, are skipped. Any
 * failure, including a missing file or a line too short for Substring, is rethrown as
 * RegraDeNegocioException with the original message.
 */
using System;
using System.Collections.Generic;
using Jalritor.Boleto.Pagamento.Entidades;
using System.IO;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Boleto.Pagamento
{
	public class Retorno
	{
		public List<Entidades.Retorno> CarregaRetorno(string diretorioArquivo, int numeroBanco)
		{
			string x = string.Empty;
			DateTime dataGeracao = DateTime.MinValue;
			List<Entidades.Retorno> retorno = new List<Entidades.Retorno>();
			try
			{
				if (!string.IsNullOrWhiteSpace(diretorioArquivo) && File.Exists(diretorioArquivo))
				{
					using (StreamReader leitor = new StreamReader(diretorioArquivo))
					{
						bool check = true;
						// The loop actually ends when ReadLine returns null at end of file.
						while (leitor.BaseStream.CanRead)
						{
							x = leitor.ReadLine();
							if (x == null)
							{
								break;
							}
							if (check)
							{
								int banco = ConversorHelper.Int(x.Substring(0, 3));
								if (numeroBanco != banco) throw new Exception("Banco informado para leitura do arquivo, não é o mesmo banco do arquivo. Banco: " + FuncoesHelper.DescricaoBanco(banco));
								if (x.Substring(142, 1).Equals("1")) throw new Exception("O arquivo importado é um arquivo de remessa. Deve ser importado um arquivo válido de retorno.");
								// The header date is stored as ddMMyyyy from position 143 and
								// rebuilt as "dd/MM/yyyy" for the helper.
								dataGeracao = ConversorHelper.Date(string.Format("{0}/{1}/{2}", x.Substring(143, 2), x.Substring(145, 2), x.Substring(147, 4)));
								check = false;
							}

                            // Position 13 holds the segment letter and positions 17-18 the J52
                            // identifier, matching where the remittance writes them.
                            if (!(x.Substring(13, 1).Equals("J"))
                                || (x.Substring(13, 1).Equals("J") && x.Substring(17, 2).Equals("52"))) 
                                continue;

                            // The ten-character occurrence field at 230 is kept raw and also
                            // translated for the bank, and amounts are in cents, so
                            // "000000000123457" becomes 1234.57.
                            retorno.Add(new Entidades.Retorno()
                            {
                                TipoRetorno = TipoRetorno.Movimentacao,
                                TiposRetornosDescricoes = UtilPagamento.FuncoesHelper.DescricaoMovimentoRetorno(x.Substring(230, 10), numeroBanco),
                                OcorrenciaCodigoMotivo = x.Substring(230, 10),
                                Numero = x.Substring(182, 20).Trim(),
                                Fornecedor = x.Substring(61, 30).Trim(),
                                CodigoBarras = x.Substring(17, 44).Trim(),
								DataVencimento = ConversorHelper.Date(string.Format("{0}/{1}/{2}", x.Substring(91, 2), x.Substring(93, 2), x.Substring(95, 4))),
								DataOcorrencia = dataGeracao,
                                DataPagamento = ConversorHelper.Date(string.Format("{0}/{1}/{2}", x.Substring(144, 2), x.Substring(146, 2), x.Substring(148, 4))),
                                ValorTitulo = (ConversorHelper.Decimal(x.Substring(99, 15).Trim()) / 100),
                                ValorPago = (ConversorHelper.Decimal(x.Substring(152, 15).Trim()) / 100)
                            });
						}
					}
				}
				else throw new Exception("Não foi informado o arquivo de retorno para ser lido.");
			}
			catch (Exception ex)
			{
				throw new RegraDeNegocioException(ex.Message, ex);
			}
			return retorno;
		}

    }
}
