/*
 * Builds the text of a CNAB 240 payment remittance and wraps it in an MV_Arquivo whose name
 * depends on the file type. GerarRemessa splits the titles into up to five groups, then writes a
 * file header, one batch per non-empty group and a file trailer; each batch is a batch header,
 * detail segments and a batch trailer. Three instance counters carry state between these builders:
 * the batch number, the detail sequence within the current batch and the running record total. The
 * builders only print correct numbers when they are called in that order.
 */
using Evvavex.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento.Remessa.Bradesco.Layouts
{
	internal class CNAB240
	{
		/// <summary>
		/// Input for the whole run: its titles drive the batches, and its EmitenteBanco supplies
		/// the bank and company fields of every record.
		/// </summary>
		private Jalritor.Boleto.Pagamento.Entidades.MV_RemessaPagamento _remessaPagamento;

		/// <summary>
		/// Running record total printed in the file trailer; the file header and trailer each add
		/// one, and each batch trailer adds its details plus two.
		/// </summary>
		private int _totalRegistrosArquivo;

		/// <summary>
		/// Incremented by each batch header, so while a batch is being written it holds that
		/// batch's number, and at the end it holds the batch count.
		/// </summary>
		private int _totalLotesArquivo;

		/// <summary>
		/// Detail number within the current batch, reset by GerarLote and
		/// GerarLoteConcessionariasTributos and incremented by each segment builder before it
		/// writes.
		/// </summary>
		private int _sequencial;

		internal CNAB240(Jalritor.Boleto.Pagamento.Entidades.MV_RemessaPagamento remessaPagamento)
		{
			_remessaPagamento = remessaPagamento;
		}

		internal Jalritor.Boleto.Entidades.MV_Arquivo Gerar()
		{
			Jalritor.Boleto.Entidades.MV_Arquivo mV_Arquivo = new Jalritor.Boleto.Entidades.MV_Arquivo();
			try
			{
				// A TipoArquivo other than Sistema or Finnet leaves Nome and Extensao unset, but
				// the content is still generated.
				switch (_remessaPagamento.TipoArquivo)
				{
				case TipoArquivo.Sistema:
					// Day and month of the current date plus the sequence padded to two digits: on
					// 5 March with sequence 7 the name is PG050307.REM; a sequence of 100 or more
					// just adds digits.
					mV_Arquivo.Nome = string.Format("PG{0:ddMM}{1:00}.REM", DateTime.Now, _remessaPagamento.SequenciaArquivo);
					mV_Arquivo.Extensao = Extencion.REM;
					break;
				case TipoArquivo.Finnet:
					// Bank number padded to three digits, the account token as it is, the current
					// date as ddMMyy and the Finnet sequence appended unformatted.
					mV_Arquivo.Nome = string.Format("PGF.{0:000}.{1}.{2:ddMMyy}{3}.REM", _remessaPagamento.EmitenteBanco.NumeroBancoNomenclaturaFinnet, _remessaPagamento.EmitenteBanco.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaPagamento.SequencialPagamentoFinnet);
					mV_Arquivo.Extensao = Extencion.REM;
					break;
				}
				mV_Arquivo.Conteudo = GerarRemessa();
				return mV_Arquivo;
			}
			catch (Exception ex)
			{
				// Any failure, including one raised inside the record builders, is rethrown as a
				// plain Exception with the same message and the original as InnerException.
				throw new Exception(ex.Message, ex);
			}
		}

		private string GerarRemessa()
		{
			// Records are separated with AppendLine, so line endings are the host's
			// Environment.NewLine and the text ends with one after the trailer.
			StringBuilder stringBuilder = new StringBuilder();
			// Reset here so that calling Gerar again on the same instance starts from zero;
			// _sequencial is reset per batch instead.
			_totalRegistrosArquivo = 0;
			_totalLotesArquivo = 0;
			List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> linhaDigitavelBradesco = new List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo>();
			List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> linhaDigitavelOutrosBancos = new List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo>();
			List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> pixTransferencia = new List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo>();
			List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> pixQRCode = new List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo>();
			List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> concessionariaTributo = new List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo>();
			// The order of the checks decides the group: a PIX title lands in a PIX batch whatever
			// its barcode, and a barcode whose first three characters, converted by
			// ConversorHelper.Int, equal NumeroBanco goes to the same-bank batch even when its
			// type is ConcessionariasTributos. With NumeroBanco 123, a barcode starting 123 goes
			// to the first list, one starting 456 of type ConcessionariasTributos to the utility
			// list, and any other to the other-banks list.
			foreach (Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo in _remessaPagamento.Titulos)
			{
				if (titulo.FormaLancamento == UtilPagamento.FormaLancamento.PIXTransferencia)
				{
					pixTransferencia.Add(titulo);
				}
				else if (titulo.FormaLancamento == UtilPagamento.FormaLancamento.PIXQRCode)
				{
					pixQRCode.Add(titulo);
				}
				else if (ConversorHelper.Int(TextoHelper.Substring(titulo.CodigoBarras, 0, 3)) == _remessaPagamento.EmitenteBanco.NumeroBanco)
				{
					linhaDigitavelBradesco.Add(titulo);
				}
				else if (titulo.TipoCodigoBarrasPagamento == UtilPagamento.TipoCodigoBarrasPagamento.ConcessionariasTributos)
				{
					concessionariaTributo.Add(titulo);
				}
				else
				{
					linhaDigitavelOutrosBancos.Add(titulo);
				}
			}
			// The batches are written in a fixed order, and each is written only if it has titles,
			// so batch numbers stay consecutive with no gaps. The utility and tax batch uses
			// form code "11" and is built from segment O instead of J and J52.
			stringBuilder.AppendLine(GerarHeader());
			if (linhaDigitavelBradesco.Count > 0)
			{
				// The form code is copied unpadded into the batch header, so each code passed here
				// must be exactly two characters to keep the record width.
				stringBuilder.Append(GerarLote(linhaDigitavelBradesco, "30"));
			}
			if (linhaDigitavelOutrosBancos.Count > 0)
			{
				stringBuilder.Append(GerarLote(linhaDigitavelOutrosBancos, "31"));
			}
			if (pixTransferencia.Count > 0)
			{
				stringBuilder.Append(GerarLote(pixTransferencia, "45"));
			}
			if (pixQRCode.Count > 0)
			{
				stringBuilder.Append(GerarLote(pixQRCode, "47"));
			}
			if (concessionariaTributo.Count > 0)
			{
				stringBuilder.Append(GerarLoteConcessionariasTributos(concessionariaTributo, "11"));
			}
			// Written last because it prints the final batch and record totals. With no titles at
			// all only the header and trailer are written: 0 batches and 2 records.
			stringBuilder.AppendLine(GerarTrailer());
			return stringBuilder.ToString();
		}

		/// <summary>
		/// File header, counted as one record: bank number, batch 0000, record type 0, blanks, the
		/// company's inscription type and number, agreement, branch, account, company and bank
		/// names, the constant 1, then date, time and file sequence.
		/// </summary>
		private string GerarHeader()
		{
			StringBuilder stringBuilder = new StringBuilder();
			Jalritor.Boleto.Pagamento.Entidades.MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
			_totalRegistrosArquivo++;
			stringBuilder.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
			stringBuilder.Append("0000");
			stringBuilder.Append("0");
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
			// Inscription type comes from the raw string length with no digit filtering: 11
			// characters or fewer give 1, more give 2. A null Emi_CNPJ makes the lifted comparison
			// false, so it gives 2.
			if (emitenteBanco.Emi_CNPJ?.Length <= 11)
			{
				stringBuilder.Append("1");
			}
			else
			{
				stringBuilder.Append("2");
			}
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Convenio, 20, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Agencia, 5, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Conta, 12, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(" ");
			// Accents are removed before padding to 30, and upper-casing is applied after padding.
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper());
			stringBuilder.Append(FuncoesHelper.FormataCampo(FuncoesHelper.DescricaoBanco(emitenteBanco.NumeroBanco), 30, " ", AlinhametoValor.Esquerda).ToUpper());
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
			stringBuilder.Append("1");
			// Generation date as ddMMyyyy and time as HHmmss, each from its own DateTime.Now read.
			stringBuilder.AppendFormat("{0:ddMMyyyy}", DateTime.Now);
			stringBuilder.AppendFormat("{0:HHmmss}", DateTime.Now);
			// The same SequenciaArquivo that appears in the Sistema file name, here padded to six
			// digits.
			stringBuilder.AppendFormat("{0:000000}", _remessaPagamento.SequenciaArquivo);
			stringBuilder.Append("089");
			stringBuilder.Append("01600");
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 69, " ", AlinhametoValor.Direita));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// The header must come first because it advances _totalLotesArquivo, which the details and
		/// trailer then print as their batch number. Resetting _sequencial makes detail numbering
		/// restart at 00001 in every batch.
		/// </summary>
		private string GerarLote(List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> titulos, string formaPagamento)
		{
			StringBuilder stringBuilder = new StringBuilder();
			_sequencial = 0;
			stringBuilder.AppendLine(GerarHeaderLote(formaPagamento));
			stringBuilder.Append(GerarDetalhe(titulos));
			stringBuilder.AppendLine(GerarTrailerLote(titulos));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Same shape as GerarLote, but every title becomes a single segment O record; the batch
		/// trailer is the same one.
		/// </summary>
		private string GerarLoteConcessionariasTributos(List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> titulos, string formaPagamento)
		{
			StringBuilder stringBuilder = new StringBuilder();
			_sequencial = 0;
			stringBuilder.AppendLine(GerarHeaderLote(formaPagamento));
			stringBuilder.Append(GerarDetalheConcessionariasTributos(titulos));
			stringBuilder.AppendLine(GerarTrailerLote(titulos));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// The counter is advanced before it is written, so the first batch is 0001 and the second
		/// 0002. After bank and batch come record type 1, operation C, service 20, the form code
		/// and the constant 040, then the company's data and address.
		/// </summary>
		private string GerarHeaderLote(string formaPagamento)
		{
			StringBuilder stringBuilder = new StringBuilder();
			Jalritor.Boleto.Pagamento.Entidades.MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
			_totalLotesArquivo++;
			stringBuilder.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
			stringBuilder.AppendFormat("{0:0000}", _totalLotesArquivo);
			stringBuilder.Append("1");
			stringBuilder.Append("C");
			stringBuilder.Append("20");
			stringBuilder.Append(formaPagamento);
			stringBuilder.Append("040");
			stringBuilder.Append(" ");
			// Same inscription-type rule as in the file header, null included.
			if (emitenteBanco.Emi_CNPJ?.Length <= 11)
			{
				stringBuilder.Append("1");
			}
			else
			{
				stringBuilder.Append("2");
			}
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Convenio, 20, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Agencia, 5, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoAgencia, 1, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Conta, 12, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.DigitoConta, 1, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(" ");
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 30, " ", AlinhametoValor.Esquerda).ToUpper());
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 40, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_Endereco), 30, " ", AlinhametoValor.Esquerda).ToUpper());
			// The street number is zero-padded to five positions like a numeric field.
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_Numero, 5, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_Complemento), 15, " ", AlinhametoValor.Esquerda).ToUpper());
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_Cidade), 20, " ", AlinhametoValor.Esquerda).ToUpper());
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.SomenteNumeros(emitenteBanco.Emi_CEP), 8, "0", AlinhametoValor.Direita));
			// The state is appended as it is, without FormataCampo, so any value other than two
			// characters shifts every later position.
			stringBuilder.Append(emitenteBanco.Emi_Estado);
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 8, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Each title gives a J and a J52 segment, plus a B segment when it is a PIX transfer, and
		/// each segment takes the next _sequencial. Three titles with one PIX transfer give 7
		/// detail records and leave _sequencial at 7.
		/// </summary>
		private string GerarDetalhe(List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> titulos)
		{
			StringBuilder stringBuilder = new StringBuilder();
			foreach (Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo in titulos)
			{
				// Each builder numbers itself as it runs, so swapping these calls swaps their
				// sequence numbers.
				stringBuilder.AppendLine(GerarDetalheSegmentoJ(titulo));
				stringBuilder.AppendLine(GerarDetalheSegmentoJ52(titulo));
				if (titulo.FormaLancamento == UtilPagamento.FormaLancamento.PIXTransferencia)
				{
					stringBuilder.AppendLine(GerarDetalheSegmentoB(titulo));
				}
			}
			return stringBuilder.ToString();
		}

		/// <summary>
		/// One segment O per title, so _sequencial ends equal to the title count.
		/// </summary>
		private string GerarDetalheConcessionariasTributos(List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> titulos)
		{
			StringBuilder stringBuilder = new StringBuilder();
			foreach (Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo in titulos)
			{
				stringBuilder.AppendLine(GerarDetalheSegmentoO(titulo));
			}
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Segment J: bank, current batch number, record type 3 and sequence, then segment J and
		/// movement type 0, followed by the barcode, supplier name, dates and amounts.
		/// </summary>
		private string GerarDetalheSegmentoJ(Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo)
		{
			StringBuilder stringBuilder = new StringBuilder();
			Jalritor.Boleto.Pagamento.Entidades.MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
			_sequencial++;
			stringBuilder.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
			stringBuilder.AppendFormat("{0:0000}", _totalLotesArquivo);
			stringBuilder.Append("3");
			stringBuilder.AppendFormat("{0:00000}", _sequencial);
			stringBuilder.Append("J");
			stringBuilder.Append("0");
			// A blank or null instruction code is written as 00; a non-blank one is appended
			// unpadded, so it has to be two characters.
			if (string.IsNullOrWhiteSpace(emitenteBanco.CodigoInstrucaoMovimentoPagamento))
			{
				stringBuilder.Append("00");
			}
			else
			{
				stringBuilder.Append(emitenteBanco.CodigoInstrucaoMovimentoPagamento);
			}
			stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 44, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 30, " ", AlinhametoValor.Esquerda).ToUpper());
			stringBuilder.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);
			// Each amount is rounded to two places and scaled to cents, and the integer format
			// prints 15 digits: 1234.50 becomes 123450 and is written 000000000123450. Discount,
			// surcharge and payment follow the same pattern.
			stringBuilder.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100m);
			stringBuilder.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorDesconto, 2) * 100m);
			stringBuilder.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorAcrescimo, 2) * 100m);
			stringBuilder.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);
			stringBuilder.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100m);
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita));
			// NumeroSequencia goes left-aligned in 20 positions, followed by 20 blanks.
			stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 20, " ", AlinhametoValor.Direita));
			stringBuilder.Append("09");
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 6, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Segment J52: the same prefix as J with segment J, a blank, movement 00 and the id 52,
		/// then the emitter block and the supplier block, each with an inscription type, a 15-digit
		/// document and a 40-character name.
		/// </summary>
		private string GerarDetalheSegmentoJ52(Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo)
		{
			StringBuilder stringBuilder = new StringBuilder();
			Jalritor.Boleto.Pagamento.Entidades.MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
			_sequencial++;
			stringBuilder.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
			stringBuilder.AppendFormat("{0:0000}", _totalLotesArquivo);
			stringBuilder.Append("3");
			stringBuilder.AppendFormat("{0:00000}", _sequencial);
			stringBuilder.Append("J");
			stringBuilder.Append(" ");
			stringBuilder.Append("00");
			stringBuilder.Append("52");
			if (emitenteBanco.Emi_CNPJ?.Length <= 11)
			{
				stringBuilder.Append("1");
			}
			else
			{
				stringBuilder.Append("2");
			}
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
			// The supplier's inscription type follows the same length rule, so a null
			// FornecedorCNPJCPF gives 2.
			if (titulo.FornecedorCNPJCPF?.Length <= 11)
			{
				stringBuilder.Append("1");
			}
			else
			{
				stringBuilder.Append("2");
			}
			stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.FornecedorCNPJCPF, 15, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(titulo.FornecedorNome), 40, " ", AlinhametoValor.Esquerda).ToUpper());
			// Both branches write 109 positions: 77 for PixPagamento plus 32 blanks, or 1 type
			// digit, 15 document digits, 40 name characters and 53 blanks. The record length is
			// therefore the same whatever the format.
			if (titulo.FormatoPagamento == UtilPagamento.FormatoPagamento.Pix)
			{
				stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 77, " ", AlinhametoValor.Esquerda));
				stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 32, " ", AlinhametoValor.Direita));
			}
			else
			{
				if (emitenteBanco.Emi_CNPJ?.Length <= 11)
				{
					stringBuilder.Append("1");
				}
				else
				{
					stringBuilder.Append("2");
				}
				stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 15, "0", AlinhametoValor.Direita));
				stringBuilder.Append(FuncoesHelper.FormataCampo(TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 40, " ", AlinhametoValor.Esquerda).ToUpper());
				stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 53, " ", AlinhametoValor.Direita));
			}
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Segment B, written only for PIX transfer titles: after the usual prefix come the PIX key
		/// type, the emitter's inscription and PixPagamento in a 100-character field.
		/// </summary>
		private string GerarDetalheSegmentoB(Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo)
		{
			StringBuilder stringBuilder = new StringBuilder();
			Jalritor.Boleto.Pagamento.Entidades.MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
			_sequencial++;
			stringBuilder.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
			stringBuilder.AppendFormat("{0:0000}", _totalLotesArquivo);
			stringBuilder.Append("3");
			stringBuilder.AppendFormat("{0:00000}", _sequencial);
			stringBuilder.Append("B");
			// A null TipoChavePIX falls back to CPFCNPJ, and the enum's id from EnumHelper is
			// zero-padded to two digits.
			stringBuilder.Append(FuncoesHelper.FormataCampo(EnumHelper.RetornaIdDoEnumerado(titulo.TipoChavePIX ?? UtilPagamento.TipoChavePIX.CPFCNPJ).ToString(), 2, "0", AlinhametoValor.Direita));
			stringBuilder.Append(" ");
			// Length is read directly, so a null Emi_CNPJ throws a NullReferenceException here,
			// which Gerar rethrows.
			if (emitenteBanco.Emi_CNPJ.Length <= 11)
			{
				stringBuilder.Append("1");
			}
			else
			{
				stringBuilder.Append("2");
			}
			stringBuilder.Append(FuncoesHelper.FormataCampo(emitenteBanco.Emi_CNPJ, 14, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 30, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 65, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.PixPagamento, 100, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Segment O for utility and tax titles: after the usual prefix come segment O and 000, the
		/// barcode in 48 positions, supplier name, due date, the literal REA, a zero field, the
		/// title value, payment date and payment value.
		/// </summary>
		private string GerarDetalheSegmentoO(Jalritor.Boleto.Pagamento.Entidades.MV_Titulo titulo)
		{
			StringBuilder stringBuilder = new StringBuilder();
			Jalritor.Boleto.Pagamento.Entidades.MV_EmitenteBanco emitenteBanco = _remessaPagamento.EmitenteBanco;
			_sequencial++;
			stringBuilder.AppendFormat("{0:000}", emitenteBanco.NumeroBanco);
			stringBuilder.AppendFormat("{0:0000}", _totalLotesArquivo);
			stringBuilder.Append("3");
			stringBuilder.AppendFormat("{0:00000}", _sequencial);
			stringBuilder.Append("O");
			stringBuilder.Append("000");
			stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.CodigoBarras, 48, "0", AlinhametoValor.Direita));
			string text = TextoHelper.RemoveAcentos(titulo.FornecedorNome);
			// The name is upper-cased before padding here, the reverse of the order used in the J
			// builders.
			stringBuilder.Append(FuncoesHelper.FormataCampo(text.ToUpper(), 30, " ", AlinhametoValor.Esquerda));
			stringBuilder.AppendFormat("{0:ddMMyyyy}", titulo.DataVencimento);
			stringBuilder.Append("REA");
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 15, "0", AlinhametoValor.Direita));
			// Same cents conversion as segment J: rounded to two places, multiplied by 100 and
			// printed as 15 digits.
			stringBuilder.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorTitulo, 2) * 100m);
			stringBuilder.AppendFormat("{0:ddMMyyyy}", titulo.DataPagamento);
			stringBuilder.AppendFormat("{0:000000000000000}", ConversorHelper.Round(titulo.ValorPagamento, 2) * 100m);
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 9, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 3, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(titulo.NumeroSequencia, 20, " ", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 21, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 15, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 10, "0", AlinhametoValor.Direita));
			return stringBuilder.ToString();
		}

		/// <summary>
		/// The record count is _sequencial plus 2 for this batch's header and trailer, so this must
		/// run after the details. Two titles without PIX give 4 details and a count of 000006.
		/// </summary>
		private string GerarTrailerLote(List<Jalritor.Boleto.Pagamento.Entidades.MV_Titulo> titulos)
		{
			StringBuilder stringBuilder = new StringBuilder();
			stringBuilder.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);
			stringBuilder.AppendFormat("{0:0000}", _totalLotesArquivo);
			stringBuilder.Append("5");
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Esquerda));
			stringBuilder.AppendFormat("{0:000000}", _sequencial + 2);
			// Sum of ValorPagamento over the batch's titles, rounded and scaled to cents in 18
			// digits.
			stringBuilder.AppendFormat("{0:000000000000000000}", ConversorHelper.Round(titulos.Sum((Jalritor.Boleto.Pagamento.Entidades.MV_Titulo x) => x.ValorPagamento), 2) * 100m);
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 18, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 165, " ", AlinhametoValor.Direita));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 10, " ", AlinhametoValor.Direita));
			// Adds the same count printed above to the file total that GerarTrailer reads.
			_totalRegistrosArquivo += _sequencial + 2;
			return stringBuilder.ToString();
		}

		/// <summary>
		/// Counts itself before printing, then writes batch 9999, record type 9, the batch count
		/// and the record total. One batch of two titles without PIX gives 1 header, 6 batch
		/// records and 1 trailer, so 000008.
		/// </summary>
		private string GerarTrailer()
		{
			StringBuilder stringBuilder = new StringBuilder();
			_totalRegistrosArquivo++;
			stringBuilder.AppendFormat("{0:000}", _remessaPagamento.EmitenteBanco.NumeroBanco);
			stringBuilder.Append("9999");
			stringBuilder.Append("9");
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 9, " ", AlinhametoValor.Direita));
			stringBuilder.AppendFormat("{0:000000}", _totalLotesArquivo);
			stringBuilder.AppendFormat("{0:000000}", _totalRegistrosArquivo);
			stringBuilder.Append(FuncoesHelper.FormataCampo("0", 6, "0", AlinhametoValor.Esquerda));
			stringBuilder.Append(FuncoesHelper.FormataCampo(" ", 205, " ", AlinhametoValor.Esquerda));
			return stringBuilder.ToString();
		}
	}
}
