/*
 * Builds a CNAB 240 payment remittance as fixed-width text lines for one paying account. Gerar
 * stores the titles, account, sequence and layout in fields. GerarArquivo then picks the layout,
 * and GerarCNAB_240 writes the file header, sorts the titles into up to five lots, writes each lot
 * through GerarLoteCNAB240 or GerarLoteConcessionariasTributosCNAB240, and closes with the file
 * trailer. The lot and record counters are fields shared by every step, so lots must be written
 * one after another within a single call. Bank-number switches swap codes and filler, with
 * branches sized so that later fields keep their positions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Evvavex.Util;

namespace Jalritor.Boleto.Pagamento
{
    /// <summary>
    /// Each Gerar call overwrites the stored titles, account, layout and counters, so one instance
    /// produces one file at a time.
    /// </summary>
    public class PagamentoRemessa
    {
		/// <summary>
		/// Sequence given by the caller; it is written with six digits in the file header for most
		/// banks and with two digits in the generated file name.
		/// </summary>
		int SequenciaArquivo;
		/// <summary>
		/// Counts every record line in the file, including the header and trailer; it is reset at
		/// the start of GerarCNAB_240 and written in the file trailer.
		/// </summary>
		int TotalRegistrosArquivo;
		/// <summary>
		/// Incremented as each lot starts, so it is both the running lot count and the number
		/// stamped on every record of the lot being written.
		/// </summary>
		int TotalLotesArquivo;
		List<MV_Titulo> listTitulos;
		MV_EmitenteBanco emitenteBanco;
		/// <summary>
		/// Null means GerarArquivo looks the layout up from the bank number.
		/// </summary>
		Layout? layout = null;
		/// <summary>
		/// GerarNomeArquivo sets this only for the bank numbers it lists; for any other bank it
		/// keeps whatever it held before.
		/// </summary>
		public string NomeArquivo { get; private set; }
		public Extencion ExtensaoArquivo { get; private set; }

		public StringBuilder Gerar(List<MV_Titulo> listTitulos, MV_EmitenteBanco emitenteBanco, int sequenciaArquivo, Layout? layout = null)
		{
			try
			{
				// An empty list is rejected here; a null list fails on Count and is rewrapped by
				// the catch below.
				if (listTitulos.Count == 0) throw new Exception("Não foi informado nenhum título para gerar a remessa de pagamentos.");

				this.listTitulos = listTitulos;
				this.emitenteBanco = emitenteBanco;
				this.SequenciaArquivo = sequenciaArquivo;
				this.layout = layout;

				return GerarArquivo();

			}
			catch (Exception ex)
			{
				// Rewraps with the same message and keeps the original as InnerException.
				throw new Exception(ex.Message, ex);
			}
		}

		private StringBuilder GerarArquivo()
		{
			StringBuilder result = null;
			// A layout passed to Gerar wins; otherwise the helper chooses one from the bank
			// number, and that choice stays in the field.
			if (!this.layout.HasValue)
			{
				this.layout = UtilPagamento.FuncoesHelper.RetornaLayout(this.emitenteBanco.NumeroBanco);
			}
			switch (this.layout)
			{
				case Layout.CNAB240:
					result = GerarCNAB_240();
					break;
				// Any layout other than CNAB240 leaves result null, so Gerar returns null instead
				// of throwing.
				default:
					break;
			}
			return result;
		}

		private StringBuilder GerarCNAB_240()
		{
			StringBuilder arquivo = new StringBuilder();
			try
			{
				// The counters are reset here because the same instance may already have generated
				// an earlier file.
				this.TotalRegistrosArquivo = 0;
				this.TotalLotesArquivo = 0;
				// The name uses SequenciaArquivo and today's date, so it can only be built after
				// Gerar has stored the sequence.
				GerarNomeArquivo(emitenteBanco);
				// Counts the file header line that is built next.
				this.TotalRegistrosArquivo++;

				// File header: bank code in three digits, lot "0000" and record type "0"; for bank
				// 1 this starts "00100000".
				string linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				linha += "0000";
				linha += "0";
				// Both branches add nine characters: six spaces plus "080" for bank 341, or nine
				// spaces otherwise.
				switch (emitenteBanco.NumeroBanco)
				{
					case 341:
						linha += " ".PadLeft(6, ' ');
						linha += "080";
						break;
					default:
						linha += " ".PadLeft(9, ' ');
						break;
				}
				// The document type is chosen from the raw string length: up to 11 characters
				// writes "1", anything longer writes "2". The document is then zero-padded to 14.
				if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
				linha += emitenteBanco.Emi_CNPJ.PadLeft(14, '0');
				switch (emitenteBanco.NumeroBanco)
				{
					// Each branch fills 20 characters: 9+4+7 for bank 1, 20 spaces for bank 341,
					// and the padded agreement code otherwise.
					case 1: //Banco do Brasil
						linha += emitenteBanco.Convenio.PadLeft(9, ' ');
						linha += "0126";
						linha += " ".PadRight(7, ' ');
						break;
					case 341: //Itaú
						linha += " ".PadLeft(20, ' ');
						break;
					default:
						linha += CodigoConvenioOuBeneficiario();
						break;
				}
				// PadLeft never truncates, so an agency over 5 characters or an account over 12
				// would push every later field right; these lengths are preconditions.
				linha += emitenteBanco.Agencia.PadLeft(5, '0');
				switch (emitenteBanco.NumeroBanco)
				{
					case 341: //Itaú
						linha += " ";
						break;
					default:
						// The digit is padded to at least one character and only its first
						// character is kept, so an empty digit becomes a single space.
						linha += TextoHelper.Substring(emitenteBanco.DigitoAgencia.PadRight(1, ' '), 0, 1);
						break;
				}
				linha += emitenteBanco.Conta.PadLeft(12, '0');
				// Both branches write the account digit and one blank, in opposite order for bank
				// 341.
				switch (emitenteBanco.NumeroBanco)
				{
					case 341: //Itaú
						linha += " ";
						linha += TextoHelper.Substring(emitenteBanco.DigitoConta.PadRight(1, ' '), 0, 1);
						break;
					default:
						linha += TextoHelper.Substring(emitenteBanco.DigitoConta.PadRight(1, ' '), 0, 1);
						linha += " ";
						break;
				}
				string emiRaza = TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial);
				// Accents are removed, and the first 30 characters are kept, upper-cased and
				// right-padded, so the name fills exactly 30 positions.
				linha += TextoHelper.Substring(emiRaza, 0, 30).ToUpper().PadRight(30, ' ');
				// The bank name comes from the helper, upper-cased and padded; unlike the account
				// holder's name, it is not cut to 30.
				linha += TextoHelper.RemoveAcentos(FuncoesHelper.DescricaoBanco(emitenteBanco.NumeroBanco)).ToUpper().PadRight(30, ' ');
                linha += " ".PadLeft(10, ' ');
                linha += "1"; // Arquivo Remessa (Cliente Banco) - Envio = 1 | Retorno = 2
                linha += string.Format("{0:ddMMyyyy}", DateTime.Now);
				// "HH" is a 24-hour clock, so 14:05:00 is written as 140500.
				linha += string.Format("{0:HHmmss}", DateTime.Now);
				switch (emitenteBanco.NumeroBanco)
				{
					case 341: //Itaú
						// For bank 341 these nine zeros cover both the six-digit sequence and the
						// three-digit version slot, which is why the next switch adds nothing for
						// that bank.
						linha += "0".PadLeft(9, '0');
						break;
					default:
						// Sequence 42 is written as "000042".
						linha += string.Format("{0:000000}", SequenciaArquivo);
				break;
				}
				// Three-digit layout version code for each bank, with "000" for banks not listed.
				switch (emitenteBanco.NumeroBanco)
				{
					case 341: //Itaú
						break;
					case 237://Bradesco
						linha += "089"; //Layout 155 anexo 6.9
						break;
					case 91://Unicred
						linha += "103"; //Unicred
						break;
					case 33://Santander
						linha += "060"; //Santander
						break;
					case 748://Sicredi
						linha += "082"; //Sicredi
						break;
					case 41://Banrisul
						linha += "107"; //Banrisul
						break;
					default:
						linha += "000";
						break;
				}
				switch (emitenteBanco.NumeroBanco)
				{
					case 237://Bradesco
						linha += "01600";
						break;
					case 748://Sicredi
						linha += "01600";
						break;
					case 136://Unicred
						linha += "01600";
						break;
					default:
						linha += "00000";
						break;
				}
				// Both branches end the header with 69 characters: 54 spaces plus 15 zeros for
				// bank 1, or 69 spaces otherwise.
				switch (emitenteBanco.NumeroBanco)
				{
					case 1://Banco do Brasil
						linha += " ".PadLeft(54, ' ');
						linha += " ".PadLeft(15, '0');
						break;
					default:
						linha += " ".PadLeft(69, ' ');
						break;
				}
				arquivo.AppendLine(linha);

				// Titles are split by payment kind, and each kind becomes its own lot with one
				// header, one trailer and one lot number.
				List<MV_Titulo> titulosBanco = new List<MV_Titulo>();
				List<MV_Titulo> titulosOutrosBancos = new List<MV_Titulo>();
				List<MV_Titulo> titulosPIXTransferencia = new List<MV_Titulo>();
				List<MV_Titulo> titulosPIXQRCode = new List<MV_Titulo>();
				List<MV_Titulo> titulosConcessionariasTributos = new List<MV_Titulo>();
                foreach (MV_Titulo titulo in listTitulos)
                {
                    // The tests run in this order, so a PIX title goes to a PIX lot even if its
                    // barcode type is utilities/taxes; only the remaining titles are split by
                    // barcode prefix.
                    if (titulo.FormaLancamento.GetValueOrDefault() == FormaLancamento.PIXTransferencia)
                    {
                        titulosPIXTransferencia.Add(titulo);
                    }
                    else if (titulo.FormaLancamento.GetValueOrDefault() == FormaLancamento.PIXQRCode)
                    {
                        titulosPIXQRCode.Add(titulo);
                    }
                    else if (titulo.TipoCodigoBarrasPagamento.GetValueOrDefault() == TipoCodigoBarrasPagamento.ConcessionariasTributos)
                    {
                        titulosConcessionariasTributos.Add(titulo);
                    }
                    else if (ConversorHelper.Int(TextoHelper.Substring(titulo.CodigoBarras, 0, 3)) == emitenteBanco.NumeroBanco)
                    {
                        titulosBanco.Add(titulo);
                    }
                    else
                    {
                        titulosOutrosBancos.Add(titulo);
                    }
                }

				// Lots are written in this fixed order and only when non-empty, so lot numbers
				// count only the non-empty lots: with no same-bank titles, the other-bank lot
				// becomes lot 0001.
				if (titulosBanco.Count > 0) arquivo.Append(GerarLoteCNAB240(titulosBanco, "30")); //valor 30 para crédito em conta corrente na mesma instituição
				if (titulosOutrosBancos.Count > 0) arquivo.Append(GerarLoteCNAB240(titulosOutrosBancos, "31")); //valor 31 para crédito em conta corrente em outra instituição
				if (titulosPIXTransferencia.Count > 0) arquivo.Append(GerarLoteCNAB240(titulosPIXTransferencia, "45")); //valor 45 para PIX Transferencia
				if (titulosPIXQRCode.Count > 0) arquivo.Append(GerarLoteCNAB240(titulosPIXQRCode, "47")); //valor 47 para PIX QR Code
				// Utilities and taxes take code 11 and are written with segment O instead of J.
				if (titulosConcessionariasTributos.Count > 0) arquivo.Append(GerarLoteConcessionariasTributosCNAB240(titulosConcessionariasTributos, "11")); //valor 11 para Concessionárias e Tributos

				// Counts the file trailer itself; one lot of two J titles gives 1 header + (4
				// details + 2) + 1 trailer = 8.
				this.TotalRegistrosArquivo++;
				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				linha += "9999"; //Lote de Serviço
				linha += "9"; //Tipo de Registro
				linha += " ".PadRight(9, ' ');
				// Number of lots and number of records, six digits each.
				linha += string.Format("{0:000000}", this.TotalLotesArquivo);
				linha += string.Format("{0:000000}", this.TotalRegistrosArquivo);
				// Both branches add 211 characters: 211 spaces, or six zeros plus 205 spaces.
				switch (emitenteBanco.NumeroBanco)
				{
					case 33://Santander
					case 341://Itaú
						linha += " ".PadRight(211, ' ');
						break;
					default:
						linha += "0".PadRight(6, '0');
						linha += " ".PadRight(205, ' ');
						break;
				}
				arquivo.AppendLine(linha);

			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message, ex);
			}

			return arquivo;
		}
		/// <summary>
		/// Writes one lot of segment J records between a header and a trailer: for each title a J
		/// detail and a J52 record, plus a segment B record in PIX transfer lots ("45").
		/// registroLote counts detail records only, and the trailer adds two.
		/// </summary>
		private StringBuilder GerarLoteCNAB240(List<MV_Titulo> listaTitulos, string formaPagamento)
		{
			StringBuilder lote = new StringBuilder();
			string linha;
			string EmiRazaSoci = TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial);
			int registroLote = 0;
			// Incremented before the header is built, so the header, details and trailer all carry
			// this lot's number.
			this.TotalLotesArquivo++;

			linha = GerarHeaderLote(formaPagamento);
			lote.AppendLine(linha);
			
			foreach (MV_Titulo titBanco in listaTitulos)
			{
				// registroLote is the record's position in the lot and keeps rising across J, J52
				// and B; two titles in a non-PIX lot are numbered 1 to 4.
				registroLote++;
				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				linha += string.Format("{0:0000}", this.TotalLotesArquivo);
				linha += "3"; //Tipo de Registro - Detalhe
				linha += string.Format("{0:00000}", registroLote);
				linha += "J"; //Segmento de Registro Detalhe J
				linha += "0"; //Codigo do Movimento remessa
				// A configured instruction code that is not exactly two characters long would
				// shift the rest of the line.
				if (string.IsNullOrWhiteSpace(emitenteBanco.CodigoInstrucaoMovimentoPagamento)) linha += "00"; else linha += emitenteBanco.CodigoInstrucaoMovimentoPagamento; //Código de Movimento para o arquivo de remessa
				// PIX-format titles carry no barcode, so the 44-digit field is zero-filled.
				if (titBanco.FormatoPagamento.GetValueOrDefault() == FormatoPagamento.Pix)
				{
					linha += "0".PadLeft(44, '0');
				}
				else
				{
					linha += titBanco.CodigoBarras.PadLeft(44, '0');
				}

				string forNome = TextoHelper.RemoveAcentos(titBanco.FornecedorNome);
				linha += TextoHelper.Substring(forNome, 0, 30).ToUpper().PadRight(30, ' ');
				linha += string.Format("{0:ddMMyyyy}", titBanco.DataVencimento);
				// Amounts are rounded to cents, multiplied by 100 and written as 15 digits with no
				// decimal point: 1234.567 becomes 1234.57, then 123457, then "000000000123457".
				linha += string.Format("{0:000000000000000}", ConversorHelper.Round(titBanco.ValorTitulo, 2) * 100);
				linha += string.Format("{0:000000000000000}", ConversorHelper.Round(titBanco.ValorDesconto, 2) * 100);
				linha += string.Format("{0:000000000000000}", ConversorHelper.Round(titBanco.ValorAcrescimo, 2) * 100);
				linha += string.Format("{0:ddMMyyyy}", titBanco.DataPagamento);
				linha += string.Format("{0:000000000000000}", ConversorHelper.Round(titBanco.ValorPagamento, 2) * 100);
				linha += "0".PadLeft(15,'0'); //Nosso Número
				// The caller's reference, left-aligned in 20 characters; it must not be null.
				linha += titBanco.NumeroSequencia.PadRight(20, ' ');
				// Both branches add 28 characters: 13+15 for bank 341, or 20+2+6 otherwise.
				switch (emitenteBanco.NumeroBanco)
				{
					case 341://Itaú
						linha += " ".PadLeft(13, ' '); //Finalidade Doc/TED
						linha += " ".PadLeft(15, ' ');
						break;
					default:
						linha += " ".PadLeft(20, ' ');
						linha += "09"; //Código da moeda
						linha += " ".PadLeft(6, ' ');
						break;
				}
				// Ten spaces for banks 33, 341 and 748, or ten zeros otherwise.
				switch (emitenteBanco.NumeroBanco)
				{
					case 33:
					case 341:
					case 748:
						linha += " ".PadLeft(10, ' '); //Códigos de Aviso ao Favorecido
						break;
					default:
						linha += "0".PadLeft(10, '0'); //Códigos de Aviso ao Favorecido
						break;
				}

				lote.AppendLine(linha);

				#region segmento j52
				// The J52 record takes the next record number in the lot.
				registroLote++;

				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				linha += string.Format("{0:0000}", this.TotalLotesArquivo);
				linha += "3"; //Tipo de Registro - Detalhe
				linha += string.Format("{0:00000}", registroLote);
				linha += "J"; //Segmento de Registro Detalhe J
				// Every branch adds three characters before the "52" identifier.
				switch (emitenteBanco.NumeroBanco)
				{
					case 748: //Sicredi
						linha += " "; //Uso Exclusivo FEBRABAN/CNAB – Posição do 223 – Branco
						linha += "01"; //Código do Movimento para o Arquivo de Remessa
						break;
					case 341://Itaú
						linha += "000"; //Uso Exclusivo FEBRABAN/CNAB - Posição 223 a 225 - Brancos
						break;
					default:
						linha += " ";
						linha += "00"; //Código do Movimento para o Arquivo de Remessa
						break;
				}
				linha += "52"; //Codigo Identificador do Registro Opcional - Tabela 19 – Identificação da Origem

				// Payer document type, 15-digit document and 40-character name, followed by the
				// same three fields for the payee from FornecedorCNPJCPF.
				if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
				linha += emitenteBanco.Emi_CNPJ.PadLeft(15, '0');
				linha += TextoHelper.Substring(EmiRazaSoci, 0, 40).ToUpper().PadRight(40, ' ');

				if (titBanco.FornecedorCNPJCPF.Length <= 11) linha += "1"; else linha += "2";
				linha += titBanco.FornecedorCNPJCPF.PadLeft(15, '0');
				linha += TextoHelper.Substring(forNome, 0, 40).ToUpper().PadRight(40, ' ');
				// Both branches end the record with 109 characters: a 77-character key plus 32
				// spaces for PIX, or a 56-character block plus 53 spaces otherwise. Bank 1 fills
				// that block with zeros and spaces, while other banks repeat the payer.
				if (titBanco.FormatoPagamento.GetValueOrDefault() == FormatoPagamento.Pix)
				{
					linha += TextoHelper.Substring(titBanco.PixPagamento, 0, 77).PadRight(77, ' ');
					linha += " ".PadLeft(32, ' ');
				}
				else
				{
					switch (emitenteBanco.NumeroBanco)
					{
						case 1: //Banco do Brasil
							linha += "0";
							linha += "0".PadLeft(15, '0');
							linha += " ".PadRight(40, ' ');
							break;
						default:
							if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
							linha += emitenteBanco.Emi_CNPJ.PadLeft(15, '0');
							linha += TextoHelper.Substring(EmiRazaSoci, 0, 40).ToUpper().PadRight(40, ' ');
							break;
					}

					linha += " ".PadLeft(53, ' ');
				}
				lote.AppendLine(linha);
				#endregion

				#region segmento b
				// Only the PIX transfer lot writes segment B, so its titles take three records
				// each.
				if (formaPagamento == "45")
				{
					registroLote++;

					linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
					linha += string.Format("{0:0000}", this.TotalLotesArquivo);
					linha += "3"; //Tipo de Registro - Detalhe
					linha += string.Format("{0:00000}", registroLote);
					linha += "B"; //Segmento
					// The key type is the enum's id, defaulting to CPFCNPJ when unset, zero-padded
					// to two digits.
					linha += EnumHelper.RetornaIdDoEnumerado<TipoChavePIX>(titBanco.TipoChavePIX.GetValueOrDefault(TipoChavePIX.CPFCNPJ)).ToString().PadLeft(2, '0');
					linha += " "; //Complemento de Registro
					if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
					linha += emitenteBanco.Emi_CNPJ.PadLeft(14, '0');
					linha += " ".PadLeft(30, ' ');
					linha += " ".PadLeft(65, ' ');
					// The PIX key, at most 100 characters, left-aligned.
					linha += TextoHelper.Substring(titBanco.PixPagamento, 0, 100).PadRight(100, ' ');
					linha += " ".PadLeft(3, ' ');
					linha += " ".PadLeft(10, ' ');
					lote.AppendLine(linha);
				}
				#endregion
			}

			//Trailler lote
			lote.AppendLine(GerarTrailerLote(registroLote, listaTitulos));
			// Adds the lot header and trailer to the detail count; two titles in a "45" lot have 6
			// details, so 8 is added.
			this.TotalRegistrosArquivo += registroLote + 2;

			return lote;
		}
		/// <summary>
		/// The service type is written per bank, "00" for a bank not listed, so the later fields of
		/// the batch header keep their place.
		/// </summary>
		private string GerarHeaderLote(string formaPagamento)
		{
			// Lot header: bank code, this lot's number, record type "1" and operation "C".
			string linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
			linha += string.Format("{0:0000}", this.TotalLotesArquivo);
			linha += "1";
			linha += "C";
			switch (emitenteBanco.NumeroBanco)
			{
				case 237://Bradesco
					linha += "20";
					break;
				case 91://Unicred
					linha += "20";
					break;
				case 33://Santander
					linha += "20";
					break;
				case 1://Banco do Brasil
					linha += "98";
					break;
				case 748: //Sicredi
					linha += "03";
					break;
				case 41://Banrisul
					linha += "20";
					break;
				case 341:
					linha += "20";
					break;
				default:
					linha += "00";
					break;
			}
			// Payment form chosen by GerarCNAB_240 for this lot, for example "31" for titles of
			// other banks.
			linha += formaPagamento;
			// Three-digit lot layout version for each bank, with "000" for unlisted banks.
			switch (emitenteBanco.NumeroBanco)
			{
				case 237://Bradesco
					linha += "040"; //Layout 155 anexo 6.9
					break;
				case 91://Unicred
					linha += "040"; //Unicred
					break;
				case 33://Santander
					linha += "030"; //Santander
					break;
				case 748://Sicredi
					linha += "042"; //Sicredi
					break;
				case 41://Banrisul
					linha += "107"; //Banrisul
					break;
				case 341://Itaú
					linha += "040"; //Itaú
					break;
				default:
					linha += "000";
					break;
			}
			linha += " ";
			// Document type and 14-digit document, chosen the same way as in the file header.
			if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
			linha += emitenteBanco.Emi_CNPJ.PadLeft(14, '0');
			// The same 20-character block as in the file header.
			switch (emitenteBanco.NumeroBanco)
			{
				case 1: //Banco do Brasil
					linha += emitenteBanco.Convenio.PadLeft(9, ' ');
					linha += "0126";
					linha += " ".PadRight(7, ' ');
					break;
				case 341: //Itaú
					linha += " ".PadLeft(4, ' '); //complemento histórico do bloco detalhe, consta na tabela 31 Itaú
					linha += " ".PadLeft(16, ' ');
					break;
				default:
					linha += CodigoConvenioOuBeneficiario();
					break;
			}
			linha += emitenteBanco.Agencia.PadLeft(5, '0');
			// Both branches add 15 characters; bank 341 places blanks where the others put the
			// agency digit and a trailing filler.
			switch (emitenteBanco.NumeroBanco)
			{
				case 341://Itaú
					linha += " ";
					linha += emitenteBanco.Conta.PadLeft(12, '0');
					linha += " ";
					linha += TextoHelper.Substring(emitenteBanco.DigitoConta.PadRight(1, ' '), 0, 1);
					break;
				default:
					linha += TextoHelper.Substring(emitenteBanco.DigitoAgencia.PadRight(1, ' '), 0, 1);
					linha += emitenteBanco.Conta.PadLeft(12, '0');
					linha += TextoHelper.Substring(emitenteBanco.DigitoConta.PadRight(1, ' '), 0, 1);
					linha += " ";
					break;
			}
			linha += TextoHelper.Substring(TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial), 0, 30).ToUpper().PadRight(30, ' ');
			linha += " ".PadLeft(40, ' ');
			string emiEnd = TextoHelper.RemoveAcentos(emitenteBanco.Emi_Endereco);
			linha += TextoHelper.Substring(emiEnd, 0, 30).ToUpper().PadRight(30, ' ');
			switch (emitenteBanco.NumeroBanco)
			{
				case 33: //Santander
				case 341: //Itaú
					// Banks 33 and 341 keep only the digits, right-aligned with spaces; the others
					// zero-pad the raw number.
					linha += TextoHelper.SomenteNumeros(emitenteBanco.Emi_Numero).PadLeft(5, ' ');
					break;
				default:
					linha += emitenteBanco.Emi_Numero.PadLeft(5, '0');
					break;
			}
			string emiComp = TextoHelper.RemoveAcentos(emitenteBanco.Emi_Complemento);
			linha += TextoHelper.Substring(emiComp, 0, 15).ToUpper().PadRight(15, ' ');
			linha += TextoHelper.Substring(emitenteBanco.Emi_Cidade, 0, 20).ToUpper().PadRight(20, ' ');
			// The postal code is reduced to digits and zero-padded to 8.
			linha += TextoHelper.SomenteNumeros(emitenteBanco.Emi_CEP).PadLeft(8, '0');
			// The state is written as given, so its length decides where every later field lands.
			linha += emitenteBanco.Emi_Estado;
			linha += " ".PadLeft(8, ' ');
			// Ten blanks for banks 33, 341 and 748, or ten zeros otherwise.
			switch (emitenteBanco.NumeroBanco)
			{
				case 33: //Santander
				case 341://Itaú
				case 748: //Sicredi
					linha += " ".PadLeft(10, ' ');
					break;
				default:
					linha += "0".PadLeft(10, '0');
					break;
			}
			return linha;
		}
		/// <summary>
		/// Writes one lot of segment O records for utility and tax barcodes: one record per title
		/// and no J52 or B records. It shares the lot header, counters and trailer with the segment
		/// J lots.
		/// </summary>
		private StringBuilder GerarLoteConcessionariasTributosCNAB240(List<MV_Titulo> listaTitulos, string formaPagamento)
		{
			StringBuilder lote = new StringBuilder();
			string linha;
			string EmiRazaSoci = TextoHelper.RemoveAcentos(emitenteBanco.Emi_RazaoSocial);
			int registroLote = 0;
			this.TotalLotesArquivo++;

			linha = GerarHeaderLote(formaPagamento);
			lote.AppendLine(linha);

            foreach (MV_Titulo titBanco in listaTitulos)
			{
				registroLote++;
				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				linha += string.Format("{0:0000}", this.TotalLotesArquivo);
				linha += "3"; //Tipo de Registro - Detalhe
				linha += string.Format("{0:00000}", registroLote);
				linha += "O"; // Segmento de Registro Detalhe O
				linha += "000"; // Uso Exclusivo FEBRABAN/CNAB - Posição 222 até 224 – Brancos
				// The barcode field is 48 wide here, against 44 in segment J.
				linha += titBanco.CodigoBarras.PadLeft(48, '0');
				string forNome = TextoHelper.RemoveAcentos(titBanco.FornecedorNome);
				linha += TextoHelper.Substring(forNome, 0, 30).ToUpper().PadRight(30, ' ');
				linha += string.Format("{0:ddMMyyyy}", titBanco.DataVencimento);
				linha += "REA"; // Tipo de moeda
				linha += "0".PadLeft(15, '0');
				// Same cents encoding as segment J: rounded, multiplied by 100, 15 digits.
				linha += string.Format("{0:000000000000000}", ConversorHelper.Round(titBanco.ValorTitulo, 2) * 100);
				linha += string.Format("{0:ddMMyyyy}", titBanco.DataPagamento);
				linha += string.Format("{0:000000000000000}", ConversorHelper.Round(titBanco.ValorPagamento, 2) * 100);
				linha += " ".PadLeft(3, ' '); // Uso Exclusivo
				linha += "0".PadLeft(9, '0'); //Nosso Número
				linha += " ".PadLeft(3, ' '); // Uso Exclusivo
				linha += titBanco.NumeroSequencia.PadRight(20, ' ');
				linha += " ".PadRight(21, ' '); // Uso Exclusivo
				linha += " ".PadLeft(15, ' '); // CNPJ / CPF do Sacador / Avalista
				switch (emitenteBanco.NumeroBanco)
				{
					case 33://Santander
					case 341://Itaú
					case 748://Sicredi
						linha += " ".PadLeft(10, ' ');// Retorno do banco
						break;
					default:
						linha += "0".PadLeft(10, '0');// Retorno do banco
						break;
				}

				lote.AppendLine(linha);

			}

			//Trailler lote
			lote.AppendLine(GerarTrailerLote(registroLote, listaTitulos));
			// One record per title plus header and trailer, so three titles add 5.
			this.TotalRegistrosArquivo += registroLote + 2;

			return lote;
		}
		/// <summary>
		/// Builds the trailer for the lot that TotalLotesArquivo currently numbers, so it must be
		/// written before the next lot increments it.
		/// </summary>
		private string GerarTrailerLote(int sequencial, List<MV_Titulo> listaTitulos)
		{
			// Sum of ValorPagamento over the lot, rounded to cents: 10.50 + 20.25 gives 30.75,
			// written below as "000000000000003075" in 18 digits.
			decimal totalPagamento = ConversorHelper.Round(listaTitulos.Sum(x => x.ValorPagamento), 2);
			string linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
			linha += string.Format("{0:0000}", this.TotalLotesArquivo);
			linha += "5";
			linha += " ".PadRight(9, ' ');
			linha += string.Format("{0:000000}", sequencial + 2); //Quantidade de registros no lote conforme FEBRABAN do segmento A ao Z, começando do Header 
			linha += string.Format("{0:000000000000000000}", ConversorHelper.Round(totalPagamento, 2) * 100);
			linha += "0".PadLeft(18, '0');
			// Both branches add 171 characters: 171 spaces for bank 341, or 6 zeros plus 165
			// spaces otherwise.
			switch (emitenteBanco.NumeroBanco)
			{
				case 341: //Itaú
					linha += " ".PadLeft(171, ' '); //Uso Exclusivo
					break;
				default:
					linha += "0".PadLeft(6, '0');//Códigos de Aviso ao Favorecido
					linha += " ".PadLeft(165, ' ');
					break;
			}
			linha += " ".PadLeft(10, ' ');
			return linha;
		}
		/// <summary>
		/// The agreement code right-padded to 20 characters; it must be non-null and at most 20
		/// long to keep the header width.
		/// </summary>
		private string CodigoConvenioOuBeneficiario()
		{
			string result = string.Empty;
			result = emitenteBanco.Convenio.PadRight(20, ' ');
			return result;
		}
		private void GerarNomeArquivo(MV_EmitenteBanco emitente)
		{
			// Most banks get "PG" + today's ddMM + the sequence in two digits: on the 5th of March
			// with sequence 3 the name is "PG050303.REM". Banks 1 and 341 use ".TXT" instead.
			switch (emitente.NumeroBanco)
			{
				case 237://Bradesco
					this.NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					this.ExtensaoArquivo = Extencion.REM;
					break;
				case 91://Unicred
					this.NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					this.ExtensaoArquivo = Extencion.REM;
					break;
				case 33://Santander
					this.NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					this.ExtensaoArquivo = Extencion.REM;
					break;
				case 1://Banco do Brasil
					this.NomeArquivo = string.Format("PG{0}{1}.TXT", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					this.ExtensaoArquivo = Extencion.TXT;
					break;
				case 748://Sicredi
					this.NomeArquivo = GerarNomeArquivoSicredi(emitente);
					this.ExtensaoArquivo = Extencion.REM;
					break;
				case 41: //Banrisul
					this.NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					this.ExtensaoArquivo = Extencion.REM;
					break;
				case 341: //Itaú
					this.NomeArquivo = string.Format("PG{0}{1}.TXT", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					this.ExtensaoArquivo = Extencion.TXT;
					break;
			}
		}
		private string GerarNomeArquivoSicredi(MV_EmitenteBanco emitente)
		{
			//  MMM	Número atribuído pelo Sicredi para cada cliente. Estes números poderão ser consultados junto a rede de Agências Sicredi.
			//  M	Número correspondente ao mês(algarismo, 1 a 9 para Janeiro a Setembro, O para outubro, N para novembro e D para dezembro)
			//  DD	Dia do mês
			//  SS	Sequencial do arquivo de cobrança enviado, nos casos em que são gerados mais de um arquivo no mesmo dia.
			//  REM Extensão obrigatória do arquivo para arquivos em produção.

			List<string> mes = new List<string>() { "", "1", "2", "3", "4", "5", "6", "7", "8", "9", "O", "N", "D" };
			string NumeroDoArquivoSicredi = emitente.Convenio; // Nº do arquivo
			string Dia = string.Format("{0:dd}", DateTime.Now); // Dia
			// Month indexes the list directly; the empty first entry makes January map to "1" and
			// October to "O".
			string Mes = mes.ElementAt(DateTime.Now.Month) ?? "";
			string Sequencial = "01"; // Sequencial

			// The name depends on the length of Convenio. With "123" on day 07 in October the name
			// is "12307O01.REM". Four characters drop the month letter, and any other length gives
			// "PG" + day + "01". The sequence part is fixed at "01", whatever SequenciaArquivo
			// holds.
			if (emitente.Convenio.Length == 3)
			{
				return $"{NumeroDoArquivoSicredi}{Dia}{Mes}{Sequencial}.REM";
			}
			else if (emitente.Convenio.Length == 4)
			{
				return $"{NumeroDoArquivoSicredi}{Dia}{Sequencial}.REM";
			}
			else
				return $"PG{Dia}{Sequencial}.REM";
		}

	}
}
