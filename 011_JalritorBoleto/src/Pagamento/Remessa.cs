using Jalritor.Boleto.Pagamento.Entidades;
using Jalritor.Boleto.Pagamento.UtilPagamento;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Pagamento
{
	/// <summary>
	/// Builds one CNAB 240 payment remittance file; each call resets the record and batch counters,
	/// so one instance must not be shared by concurrent calls.
	/// </summary>
	public class Remessa
	{
		int SequenciaArquivo;
		private int TotalRegistrosArquivo;
		private int TotalLotesArquivo;
		List<Titulo> listTitulos;
		EmitenteBanco emitenteBanco;
		Layout? layout = null;

		public string NomeArquivo { get; private set; }
		public Extensao ExtensaoArquivo { get; private set; }

		public Remessa()
		{
		}

		/// <summary>
		/// Throws when the list is empty, so no file is ever built with only a header and trailer.
		/// When layout is null it is resolved from the bank number.
		/// </summary>
		public StringBuilder Gerar(List<Titulo> listTitulos, EmitenteBanco emitenteBanco, int sequenciaArquivo, Layout? layout = null)
		{
			try
			{
				if (listTitulos.Count == 0) throw new Exception("Não foi informado nenhum título para gerar a remessa de pagamentos.");
				this.listTitulos = listTitulos;
				this.emitenteBanco = emitenteBanco;
				this.SequenciaArquivo = sequenciaArquivo;
				this.layout = layout;

				return GerarArquivo();
			}
			catch (Exception ex)
			{
				// The wrapped exception keeps the inner message, so callers see the original text
				// with the original exception kept as the inner one.
				throw new Exception(ex.Message, ex);
			}
		}

		private StringBuilder GerarArquivo()
		{
			StringBuilder arquivo = null;
			// A layout passed in by the caller wins; only a missing one is resolved from the bank
			// number.
			if (!layout.HasValue)
			{
				//definir se layout CNAB240 ... ou se é layout para banco NÃO FEBRABAN...
				layout = FuncoesHelper.RetornaLayout(emitenteBanco.NumeroBanco);
			}

			// Only CNAB_240 has a generator, so any other resolved layout makes this return null
			// rather than throw.
			switch (layout)
			{
				case Layout.CNAB_240: arquivo = GerarCNAB_240(); break;
			}

			return arquivo;

		}

		private StringBuilder GerarCNAB_240()
		{
			StringBuilder arquivo = new StringBuilder();
			try
			{
				TotalRegistrosArquivo = 0;
				TotalLotesArquivo = 0;
				// Must run before the header is built, since NomeArquivo and ExtensaoArquivo are
				// read by the caller after Gerar returns. For a bank not listed there, both keep
				// their previous values.
				GerarNomeArquivo(emitenteBanco.NumeroBanco);

				//HEADER DO ARQUIVO
				TotalRegistrosArquivo++;
				string linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				//7 a 10 – 0000 "LOTE DE SERVIÇO CABEÇALHO DO ARQUIVO" - POSIÇÃO 004 A 007 4 N 0 2 str
				linha += "0000";
				//12 a 12 – 0 "REGISTRO HEADER DE ARQUIVO" - POSIÇÃO 008 A 008 1 N 0 2 str
				linha += "0";
				//13 a 17 – BRANCOS(35) "USO EXCLUSIVO FEBRABAN/CNAB" - POSIÇÃO 009 A 017
				linha += " ".PadLeft(9, ' ');
				//18 a 18 – 1=CPF 2=CNPJ - POSIÇÃO 018 A 018 1 N 0 2 str
				if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
				//19 a 32 – CNPJ OU CPF DO CLIENTE Nºde inscrição do cliente na Caixa (CNPJ/CPF) - POSIÇÃO 019 A 032 14 N 0 2 str   
				linha += emitenteBanco.Emi_CNPJ.PadLeft(14, '0');
				// Bank 1 splits positions 33 to 52 into a 9-column agreement code, a fixed
				// sequence and 7 blanks; every other bank takes the agreement code left-aligned in
				// 20 columns.
				if (emitenteBanco.NumeroBanco == 1)//Banco Brasil
				{
					//33 a 41  - 9	Código do convênio no banco - POSIÇÃO 033 A 041 9 X OCORRÊNCIA 2 str
					linha += emitenteBanco.Convenio.PadLeft(9, ' ');
					//42 a 45 – 0126 "Nº SEQUENCIAL DO ARQUIVO" - POSIÇÃO 042 A 045
					linha += "0126";
					//46 a 52 – BRANCOS(7) "USO EXCLUSIVO FEBRABAN/CNAB" - POSIÇÃO 046 A 052
					linha += " ".PadRight(7, ' ');
				}
				else
				{
					//33 a 52  - 20	Para uso das empresas
					linha += CodigoConvenioOuBeneficiario();
				}
				//53 a 57 – Prefixo da agência onde a conta do cliente está cadastrada (codAgencia) - POSIÇÃO 053 A 057 5 N OCORRÊNCIA 2 Nsd  0.0
				linha += emitenteBanco.Agencia.PadLeft(5, '0');
				//58 a 58 – Dígito verificador da agência (DVcodAgencia) - POSIÇÃO 058 A 058 1 X OCORRÊNCIA 2 str 0.0
				linha += TextoHelper.Substring(emitenteBanco.DigitoAgencia.PadRight(1, ' '), 0, 1);
				//59 a 70 – Nº da conta corrente do cliente (numConta) - POSIÇÃO 059 A 070 12 N OCORRÊNCIA 2 Nsd 0.0
				linha += emitenteBanco.Conta.PadLeft(12, '0');
				//71 a 71 – Dígito verificador da conta (DVconta) (DVconta) - POSIÇÃO 071 A 071 1 X OCORRÊNCIA 2 str 0.0
				linha += TextoHelper.Substring(emitenteBanco.DigitoConta.PadRight(1, ' '), 0, 1);
				//72 a 72 – Deverá ser obrigatoriamente espaço em branco (DVagenciaConta) – 72 A 72
				linha += " ";
				//73 a 102 – Nome do Cliente - POSIÇÃO 073 A 102 30 X OCORRÊNCIA 2 str 0.0
				string nome = TextoHelper.RetirarAcentos(emitenteBanco.Emi_RazaoSocial);
				// Cut to 30 before padding, so a longer name never pushes the later fixed columns
				// to the right.
				linha += TextoHelper.Substring(nome, 0, 30).ToUpper().PadRight(30, ' ');
				//103 a 132 – Nome do Banco - POSIÇÃO 103 A 132 30 X OCORRÊNCIA 2 str 0.0
				linha += TextoHelper.RetirarAcentos(FuncoesHelper.DescricaoBanco(emitenteBanco.NumeroBanco)).ToUpper().PadRight(30, ' ');
				//133 a 142 – BRANCOS(10) USO EXCLUSIVO FEBRABAN/CNAB - POSIÇÃO 133 A 142
				linha += " ".PadLeft(10, ' ');
				//143 a 143 – 1=ARQUIVO REMESSA / 2= ARQUIVO RETORNO (identArq) - POSIÇÃO 143 A 143 1 ALF OCORRÊNCIA 1 CCC 1
				linha += "1";
				//144 a 151 – DATA DE GERAÇÃO DO ARQUIVO
				linha += string.Format("{0:ddMMyyyy}", DateTime.Now);
				//152 a 157 – HORA DE GERAÇÃO DO ARQUIVO - POSIÇÃO 152 A 157
				linha += string.Format("{0:HHmmss}", DateTime.Now);
				//158 a 163 – NUM.SEQUENCIAL DO ARQUIVO - POSIÇÃO 158 A 163
				//Este número deverá ser sequencial e o mesmo para a remessa. Controla-se através do Nosso Número.
				linha += string.Format("{0:000000}", SequenciaArquivo);
				//164 a 166 – NUMERO DA VERSAO DO LAYOUT DO ARQUIVO - POSIÇÃO 164 A 166
				switch (emitenteBanco.NumeroBanco)
				{
					// Layout version per bank; a bank that is not listed gets "000".
					case 237: linha += "089"; break;
					case 91: linha += "103"; break;
					case 33: linha += "060"; break;
					case 748: linha += "082"; break;
					case 041: linha += "107"; break;
					default: linha += "000"; break;
				}
				//167 a 171 – Densidade de gravação do arquivo (densidade) - POSIÇÃO 167 A 171	
				switch (emitenteBanco.NumeroBanco)
				{
					// Only these bank numbers get a nonzero recording density.
					case 237: linha += "01600"; break;//BRADESCO
					case 748: linha += "01600"; break;//SICREDI
					case 136: linha += "01600"; break;//SICREDI
					default: linha += "00000"; break;
				}
				switch (emitenteBanco.NumeroBanco)
				{
					// Both branches fill 69 columns, so the line length is the same for every
					// bank.
					case 1:
						//172 a 225 – Para uso reservado do Banco
						linha += " ".PadLeft(54, ' ');
						//226 a 240 – Numero Sequencial do Registro no Arquivo
						linha += " ".PadLeft(15, '0');
						break;
					default:
						//172 a 240 – BRANCOS USO EXCLUSIVO FEBRABAN/CNAB
						linha += " ".PadLeft(69, ' ');
						break;
				}
				// The header counts as one record in TotalRegistrosArquivo, together with the
				// trailer and every batch record added later.
				arquivo.AppendLine(linha);

				//LOTES: 30 = TÍTULOS DO PRÓPRIO BANCO, 31 = TÍTULOS DE OUTROS BANCOS
				List<Titulo> titulosMesmoBanco = new List<Titulo>();
				// A bill's bank is the first three barcode digits. A barcode shorter than three
				// digits or not numeric falls into the other-banks batch, unless its converted
				// value happens to equal NumeroBanco.
				List<Titulo> titulosOutrosBancos = new List<Titulo>();
				foreach (Titulo titulo in listTitulos)
				{
					// Example: with NumeroBanco 237, a barcode starting "237..." goes to batch 30.
					if (ConversorHelper.Int(TextoHelper.Substring(titulo.CodigoBarras, 0, 3)) == emitenteBanco.NumeroBanco) titulosMesmoBanco.Add(titulo);
					else titulosOutrosBancos.Add(titulo);
				}
				// Batch 30 is always written before 31, so when both exist their batch numbers are
				// 1 and 2. When only one exists it is batch 1.
				if (titulosMesmoBanco.Count > 0) arquivo.Append(GerarLoteCNAB240(titulosMesmoBanco, "30"));
				if (titulosOutrosBancos.Count > 0) arquivo.Append(GerarLoteCNAB240(titulosOutrosBancos, "31"));

				//TRAILLER DO ARQUIVO
				TotalRegistrosArquivo++;
				// The trailer is counted before its line is built, so the record total includes
				// the trailer itself.
				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				//7 a 10 – 0000 "LOTE DE SERVIÇO CABEÇALHO DO ARQUIVO" - POSIÇÃO 004 A 007 4 N 0 2 str
				linha += "9999";
				//12 a 12 – 0 "REGISTRO HEADER DE ARQUIVO" - POSIÇÃO 008 A 008 1 N 0 2 str
				linha += "9";
				//13 a 17 – BRANCOS(35) "USO EXCLUSIVO FEBRABAN/CNAB" - POSIÇÃO 009 A 017
				linha += " ".PadRight(9, ' ');
				// 24 a 29 – QTDE DE LOTES DO ARQUIVO - POSIÇÃO 024 A 029 6 N OCORRÊNCIA 2 Qtde de lotes do arquivo Nsd 0.03
				linha += string.Format("{0:000000}", TotalLotesArquivo);
				//30 a 35 – QTDE DE REGISTROS DO ARQUIVO - POSIÇÃO 030 A 035
				linha += string.Format("{0:000000}", TotalRegistrosArquivo);
				// Bank 33 leaves the Itaú account count out and fills with 211 blanks instead;
				// both branches end at the same length.
				switch (emitenteBanco.NumeroBanco)
				{
					case 033:
						//30 a 240 – BRANCOS USO EXCLUSIVO FEBRABAN/CNAB
						linha += " ".PadRight(211, ' ');
						break;
					default:
						//36 a 41– QTDE DE CONTAS E CARTÕES(somente Itaú) - POSIÇÃO 036 A 041
						linha += "0".PadRight(6, '0');
						//42 a 240 – BRANCOS(205) USO EXCLUSIVO FEBRABAN/CNAB - POSIÇÃO 042 A 240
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
		/// Writes one batch: a header, two J records per bill, and a trailer. It advances
		/// TotalLotesArquivo, and the batch number written on every line is that new value.
		/// </summary>
		private StringBuilder GerarLoteCNAB240(List<Titulo> listaTitulos, string formaPagamento)
		{
			StringBuilder lote = new StringBuilder();
			string linha = string.Empty;

			//HEADER DO LOTE (UM LOTE PARA CADA FORMA DE PAGAMENTO)
			TotalLotesArquivo++;
			linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
			//7 a 10 – SEQUENCIAL DO LOTE - POSIÇÃO 004 A 007 4 N 0 2 str
			linha += string.Format("{0:0000}", TotalLotesArquivo);
			//12 a 12 – 1 "REGISTRO REMESSA" - POSIÇÃO 008 A 008 1 N 0 2 str
			linha += "1";
			//13 a 13 – C - POSIÇÃO 013 A 013 1 A 0 2 str
			linha += "C";
			// Service type by bank; "00" for any other bank, so later columns keep their place.
			switch (emitenteBanco.NumeroBanco)
			{
				case 237: linha += "20"; break;
				case 91: linha += "20"; break;
				case 33: linha += "20"; break;
				case 001: linha += "98"; break;
				case 748: linha += "03"; break;
				case 41: linha += "20"; break;
				default: linha += "00"; break;
			}
			//Forma de pagamento - 30 títulos do próprio banco, 31 títulos de outros bancos
			linha += formaPagamento;
			//layout do lote - POSIÇÃO 018 A 020 3 X 0 2 str
			switch (emitenteBanco.NumeroBanco)
			{
				// Batch layout version by bank; "000" for any other bank.
				case 237: linha += "040"; break;
				case 91: linha += "040"; break;
				case 33: linha += "030"; break;
				case 748: linha += "042"; break;
				case 41: linha += "107"; break;
				default: linha += "000"; break;
			}
			//21 a 21 – BRANCO - POSIÇÃO 021 A 021 1 X 0 2 str
			linha += " ";
			//22 a 22 – 1 - CPF - POSIÇÃO 022 A 022 1 N 0 2 str
			if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
			//23 a 37 – CNPJ - POSIÇÃO 023 A 037 15 N 0 2 str
			linha += emitenteBanco.Emi_CNPJ.PadLeft(14, '0');

			// Same split of positions 33 to 52 as in the file header.
			if (emitenteBanco.NumeroBanco == 1)//Banco Brasil
			{
				//33 a 41  - 9	Código do convênio no banco - POSIÇÃO 033 A 041 9 X OCORRÊNCIA 2 str
				linha += emitenteBanco.Convenio.PadLeft(9, ' ');
				//42 a 45 – 0126 "Nº SEQUENCIAL DO ARQUIVO" - POSIÇÃO 042 A 045
				linha += "0126";
				//46 a 52 – BRANCOS(7) "USO EXCLUSIVO FEBRABAN/CNAB" - POSIÇÃO 046 A 052
				linha += " ".PadRight(7, ' ');
			}
			else
			{
				//33 a 52  - 20	Para uso das empresas
				linha += CodigoConvenioOuBeneficiario();
			}
			//53 a 57 – Prefixo da agência onde a conta do cliente está cadastrada (codAgencia) - POSIÇÃO 053 A 057 5 N OCORRÊNCIA 2 Nsd  0.0
			linha += emitenteBanco.Agencia.PadLeft(5, '0');
			//58 a 58 – Dígito verificador da agência (DVcodAgencia) - POSIÇÃO 058 A 058 1 X OCORRÊNCIA 2 str 0.0
			linha += TextoHelper.Substring(emitenteBanco.DigitoAgencia.PadRight(1, ' '), 0, 1);
			//59 a 70 – Nº da conta corrente do cliente (numConta) - POSIÇÃO 059 A 070 12 N OCORRÊNCIA 2 Nsd 0.0
			linha += emitenteBanco.Conta.PadLeft(12, '0');
			//71 a 71 – Dígito verificador da conta (DVconta) (DVconta) - POSIÇÃO 071 A 071 1 X OCORRÊNCIA 2 str 0.0
			linha += TextoHelper.Substring(emitenteBanco.DigitoConta.PadRight(1, ' '), 0, 1);
			//72 a 72 – Deverá ser obrigatoriamente espaço em branco (DVagenciaConta) – 72 A 72
			linha += " ";
			//73 a 102 – Nome do Cliente - POSIÇÃO 073 A 102 30 X OCORRÊNCIA 2 str 0.0
			string nome = TextoHelper.RetirarAcentos(emitenteBanco.Emi_RazaoSocial);
			linha += TextoHelper.Substring(nome, 0, 30).ToUpper().PadRight(30, ' ');
			//103 a 142 – BRANCOS(40) Mensagem 1 - POSIÇÃO 103 A 142
			linha += " ".PadLeft(40, ' ');
			//143 a 172 –Endereco do Fornecedor - POSIÇÃO 143 A 172 30 X OCORRÊNCIA 2 str 
			var enderecoFornecedor = TextoHelper.RetirarAcentos(emitenteBanco.Emi_Endereco);
			// Address, number, complement and city are each cut and padded to a fixed width, so
			// long values cannot misalign the CEP and state that follow.
			linha += TextoHelper.Substring(enderecoFornecedor, 0, 30).ToUpper().PadRight(30, ' ');
			switch (emitenteBanco.NumeroBanco)
			{
				// For bank 33 only digits are kept and padded with spaces; other banks pad the raw
				// number with zeros.
				case 33: linha += ConversorHelper.SomenteNumeros(emitenteBanco.Emi_Numero).PadLeft(5, ' '); break;
				default: linha += emitenteBanco.Emi_Numero.PadLeft(5, '0'); break;
			}
			var complemento = TextoHelper.RetirarAcentos(emitenteBanco.Emi_Complemento);
			linha += TextoHelper.Substring(complemento, 0, 15).ToUpper().PadRight(15, ' ');
			linha += TextoHelper.Substring(emitenteBanco.Emi_Cidade, 0, 20).ToUpper().PadRight(20, ' ');
			//193 a 200 – Cep - POSIÇÃO 193 A 200 8 X OCORRÊNCIA 2 Nsd 0.5
			linha += ConversorHelper.SomenteNumeros(emitenteBanco.Emi_CEP).PadLeft(8, '0');
			// The state is appended as given, so it must already be exactly two characters to keep
			// later columns in place.
			linha += emitenteBanco.Emi_Estado;
			linha += " ".PadLeft(8, ' ');
			//Complemento do Pagamento - POSIÇÃO 213 A 222 10 X OCORRÊNCIA 2 str 0.9
			switch (emitenteBanco.NumeroBanco)
			{
				// Banks 33 and 748 take blanks in the payment complement; the others take zeros.
				case 33:
				case 748: linha += " ".PadLeft(10, ' '); break;
				default: linha += "0".PadLeft(10, '0'); break;

			}
			lote.AppendLine(linha);

			//SEGMENTO J
			int sequencialRegistroLote = 0;
			// The counter goes up once for each segment, so each bill takes two sequence numbers.
			// Example: bill 1 gets 1 and 2, bill 2 gets 3 and 4.
			foreach (Titulo titulo in listaTitulos)
			{
				sequencialRegistroLote++;
				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				//7 a 10 – Numero do lote
				linha += string.Format("{0:0000}", TotalLotesArquivo);
				//12 a 12 – 3 "REGISTRO REMESSA" - POSIÇÃO 008 A 008 1 N 0 2 str
				linha += "3";

				//13 a 17 – contador sequencia do header
				linha += string.Format("{0:00000}", sequencialRegistroLote);
				//18 a 18
				linha += "J";
				//19 a 19
				linha += "0";//branco
				//20 a 23
				linha += "00";//
				//24 a 67 – Código de barras - POSIÇÃO 024 A 067 44 N 0 2 str 
				linha += titulo.CodigoBarras.PadLeft(44, '0');
				//68 a 97 – Nome do fornecedor - POSIÇÃO 068 A 097 30 X 0 2 str 
				var nomeFornecedor = TextoHelper.RetirarAcentos(titulo.FornecedorNome);
				linha += TextoHelper.Substring(nomeFornecedor, 0, 30).ToUpper().PadRight(30, ' ');
				linha += string.Format("{0:ddMMyyyy}", titulo.DataVencimento);
				//calcula 106 a 120 – valor do título
				linha += string.Format("{0:000000000000000}", FormatHelper.ValorDecimal(titulo.ValorTitulo, 2, 2) * 100);
				//121 a 135 – valor do desconto
				linha += string.Format("{0:000000000000000}", FormatHelper.ValorDecimal(titulo.ValorDesconto, 2, 2) * 100);
				//136 a 150 – valor do acréscimo
				linha += string.Format("{0:000000000000000}", FormatHelper.ValorDecimal(titulo.ValorAcrescimo, 2, 2) * 100);
				linha += string.Format("{0:ddMMyyyy}", titulo.DataPagamento);
				linha += string.Format("{0:000000000000000}", FormatHelper.ValorDecimal(titulo.ValorPagamento, 2, 2) * 100);
				//166 a 180 – ZEROS - POSIÇÃO 136 A 150 15 N 2 00 str 
				linha += "0".PadLeft(15, '0');
				//numero do documento no cliente
				linha += titulo.NumeroSequencia.PadRight(20, ' ');
				////COD DOC DO BENEFICIÁRIO - POSIÇÃO 182 A 201 20 X
				linha += " ".PadLeft(20, ' ');
				//202 a 203 – 9S - POSIÇÃO 202 A 203 2 X 09 5 str 
				linha += "09";
				//204 a 209 – BRANCOS - POSIÇÃO 204 A 209 6 X 0 2 str 
				linha += "".PadLeft(6, ' ');
				// Same per-bank blanks-or-zeros rule as the batch header complement.
				switch (emitenteBanco.NumeroBanco)
				{
					case 33:
					case 748: linha += " ".PadLeft(10, ' '); break;
					default: linha += "0".PadLeft(10, '0'); break;

				}
				lote.AppendLine(linha);
				// The second J record takes the next sequence number after the first.
				sequencialRegistroLote++;
				linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
				//7 a 10 – Numero do lote - POSIÇÃO 004 A 007 4 N 0 2 str
				linha += string.Format("{0:0000}", TotalLotesArquivo);
				//12 a 12 – 1 "REGISTRO REMESSA" - POSIÇÃO 008 A 008 1 N 0 2 str
				linha += "3";
				//13 a 17 – contador sequencia do header
				linha += string.Format("{0:00000}", sequencialRegistroLote);
				//18 a 18
				linha += "J";
				//19 a 19
				linha += " ";//branco
							 //20 a 21
				switch (emitenteBanco.NumeroBanco)
				{
					// Only bank 748 writes "01" at 20 to 21.
					case 748: linha += "01"; break;
					default: linha += "00"; break;
				}

				//22 a 23
				linha += "52";
				//24 a 24 - 
				if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
				//25 a 39 – 1 - CPF - POSIÇÃO 022 A 022 1 N 0 2 str
				linha += emitenteBanco.Emi_CNPJ.PadLeft(15, '0');
				//40 a 79 - Cnpj fornecedor - POSIÇÃO 023 A 037 15 N 0 2 str
				linha += TextoHelper.Substring(nome, 0, 40).ToUpper().PadRight(40, ' ');
				//80 a 80 - 1=Cpf,2=Cnpj
				if (titulo.FornecedorCNPJCPF.Length <= 11) linha += "1"; else linha += "2";
				//81 a 95 – 1 - CPF - POSIÇÃO 022 A 022 1 N 0 2 str
				linha += titulo.FornecedorCNPJCPF.PadLeft(15, '0');
				//96 a 135 -Razao do forcedor
				linha += TextoHelper.Substring(nomeFornecedor, 0, 40).ToUpper().PadRight(40, ' ');
				// Bank 1 writes an empty beneficiary (origin 0, zero document, blank name); other
				// banks repeat the issuing company as the beneficiary.
				switch (emitenteBanco.NumeroBanco)
				{
					case 1://BANCO BRASIL
						   //136 a 136 - Origem do pagamento
						linha += "0";
						//137 a 180 - Cpf ou Cnpj bene fornecedor
						linha += "0".PadLeft(15, '0');
						//181 a 220 - Razao do forcedor
						linha += " ".PadRight(40, ' ');
						break;
					default:
						// This branch fills 56 columns and the bank 1 branch also fills 56, so the
						// 53 blanks that follow end both at the same length.
						if (emitenteBanco.Emi_CNPJ.Length <= 11) linha += "1"; else linha += "2";
						//81 a 95 – 1 - CPF - POSIÇÃO 022 A 022 1 N 0 2 str
						linha += emitenteBanco.Emi_CNPJ.PadLeft(15, '0');
						//181 a 220 - Razao do forcedor
						linha += TextoHelper.Substring(nome, 0, 40).ToUpper().PadRight(40, ' ');
						break;
				}
				//221 a 240 – BRANCOS - POSIÇÃO 204 A 209 6 X 0 2 str 
				linha += "".PadLeft(53, ' ');
				lote.AppendLine(linha);
			}

			//TRAILLER DO LOTE (TOTAL DOS TÍTULOS DO LOTE)
			decimal totalPagamentos = FormatHelper.ValorDecimal(listaTitulos.Sum(x => x.ValorPagamento), 2, 2);
			// Equals the header, plus two records per bill, plus the trailer. Example: 3 bills
			// give 1 + 6 + 1 = 8.
			int QtdeSeg = sequencialRegistroLote + 2;

			linha = string.Format("{0:000}", emitenteBanco.NumeroBanco);
			//7 a 10 – Numero do lote - POSIÇÃO 004 A 007 4 N 0 2 str
			linha += string.Format("{0:0000}", TotalLotesArquivo);
			//12 a 12 – 5 "REGISTRO REMESSA" - POSIÇÃO 008 A 008 1 N 0 2 str
			linha += "5";
			//13 a 17 – BRANCOS(35) "USO EXCLUSIVO FEBRABAN/CNAB" - POSIÇÃO 009 A 017
			linha += " ".PadRight(9, ' ');
			//18 a 23 – QTDE DE REGISTROS BLOCO  - POSIÇÃO 018 A 023 6 N  2
			//qtde de registros no lote : HEADER + (QTDE_TITULOS x 2) + TRAILLER
			linha += string.Format("{0:000000}", QtdeSeg);//qtde de registros do lote
													  //24 a 41 – TOTAL DO VALOR DOS PAGAMENTOS - POSIÇÃO 024 A 041 18 N 2 2
													  //   " DECIMAL NA CENTAVOS  MULTIPLICAR POR 100 - EX. VL 10.50 = 1050"
			linha += string.Format("{0:000000000000000000}", FormatHelper.ValorDecimal(totalPagamentos, 2, 2) * 100);// totalPagamentos
																													 //42 a 59 – ZEROS - POSIÇÃO 036 A 041
			linha += "0".PadLeft(18, '0');
			//62 a 65 – ZEROS - POSIÇÃO 060 A 065
			linha += "0".PadLeft(6, '0');
			////42 a 240 – BRANCOS(205) USO EXCLUSIVO FEBRABAN/CNAB - POSIÇÃO 042 A 240
			linha += " ".PadLeft(165, ' ');
			linha += " ".PadLeft(10, ' ');
			lote.AppendLine(linha);
			// Adds this batch's records to the file total, kept in step with the count written in
			// the batch trailer.
			TotalRegistrosArquivo += sequencialRegistroLote + 2;

			return lote;
		}

		private string CodigoConvenioOuBeneficiario()
		{
			string result = string.Empty;
			// Left-aligned in 20 columns. A longer agreement code is not cut and would shift later
			// columns.
			result = emitenteBanco.Convenio.PadRight(20, ' ');

			return result;
		}

		private void GerarNomeArquivo(int idBanco)
		{
			switch (idBanco)
			{
				case 237:
					// Name is PG, then day and month, then the sequence in at least two digits.
					// Example: sequence 7 on 5 March gives PG050307.REM. A sequence of 100 or more
					// makes the name longer.
					NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					ExtensaoArquivo = Extensao.REM;
					break;
				case 91:
					NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					ExtensaoArquivo = Extensao.REM;
					break;
				case 33:
					NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					ExtensaoArquivo = Extensao.REM;
					break;
				// Bank 1 is the only bank given a .TXT file.
				case 1:
					NomeArquivo = string.Format("PG{0}{1}.TXT", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					ExtensaoArquivo = Extensao.TXT;
					break;
				case 748:
					NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					ExtensaoArquivo = Extensao.REM;
					break;
				case 41:
					NomeArquivo = string.Format("PG{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", SequenciaArquivo));
					ExtensaoArquivo = Extensao.REM;
					break;


			}
		}
	}
}
