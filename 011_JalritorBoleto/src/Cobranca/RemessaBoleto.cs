using Jalritor.Boleto.Cobranca.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace Jalritor.Boleto.Cobranca
{
	/// <summary>
	/// Builds the remittance text for one bank account. Gerar validates the slips, stores them with
	/// the file sequence number, and dispatches on the layout. Afterwards NomeArquivo and
	/// ExtencaoArquivo describe the file to save.
	/// </summary>
	public class RemessaBoleto
	{
		private int _sequenciaArquivo;
		private Layout? _layout = null;
		private List<MV_Boleto> _boletos;
		public string NomeArquivo { get; private set; }
		public Extencion ExtencaoArquivo { get; private set; }
		public StringBuilder Gerar(List<MV_Boleto> boletos, int sequenciaArquivo, Layout? layout = null)
		{
			try
			{
				// An empty list is rejected up front. The header code reads
				// _boletos.FirstOrDefault() and would otherwise dereference null.
				if (boletos.Count == 0)
					throw new Exception("Não foi informado nenhum boleto para gerar a remessa bancária.");

				// All slips must share one bank and one account, because the headers and trailers
				// below are built from the first slip only.
				if (boletos.Select(x => x.NumeroBanco).Distinct().Count() > 1)
					throw new Exception("Foram informados boletos de bancos diferentes. Só é permitido gerar remessa de mesmo banco.");

				if (boletos.Select(x => x.Conta).Distinct().Count() > 1)
					throw new Exception("Foram informados boletos de contas bancárias diferentes. Só é permitido gerar remessa de mesma conta.");

				// Only exact empty strings are rejected here. A null postal code or tax id passes
				// this check and fails later, when the Q segment is built.
				var boletoNaoTemCEP = boletos.Where(x => x.Cli_CEP == string.Empty).FirstOrDefault();
				if (boletoNaoTemCEP != null)
					throw new Exception("Foram informados boletos que o cliente não possui CEP cadastrado. Cliente: " + boletoNaoTemCEP.Cli_NomeRazaoSocial);

				var boletoNaoTemCPF = boletos.Where(x => x.Cli_CPFCNPJ == string.Empty).FirstOrDefault();
				if (boletoNaoTemCPF != null)
					throw new Exception("Foram informados boletos que o cliente não possui CPF/CNPJ cadastrado. Cliente: " + boletoNaoTemCPF.Cli_NomeRazaoSocial);

				// State is stored on the instance only after every check passes, so a rejected
				// list leaves the fields from the previous call untouched.
				_boletos = boletos;
				_sequenciaArquivo = sequenciaArquivo;
				_layout = layout;
				return GerarArquivo();
			}
			catch (Exception ex)
			{

				// Every failure, including the validation messages above, is rethrown as a plain
				// Exception that keeps the message and wraps the original.
				throw new Exception(ex.Message, ex);
			}
		}
		private StringBuilder GerarArquivo()
		{
			StringBuilder arquivo = null;

			// With no layout given, the layout is looked up from the first slip's bank number. The
			// checks in Gerar guarantee that every slip has that same bank number.
			if (!_layout.HasValue)
			{
				_layout = UtilBoleto.LayoutBancoHelper.RetornaLayout(_boletos.FirstOrDefault().NumeroBanco);
			}

			// Any layout other than CNAB_240 or CNAB_400 falls through and returns null. CNAB_400
			// also returns null.
			switch (_layout)
			{
				case Layout.CNAB_240:
					arquivo = GerarCNAB_240();
					break;
				case Layout.CNAB_400:
					arquivo = GerarCNAB_400();
					break;
				default:
					break;
			}
			// Callers receive null for every layout except CNAB_240.
			return arquivo;
		}

		/// <summary>
		/// Writes a single batch, numbered 0001: file header, batch header, P/Q/optional R segments
		/// per slip, batch trailer and file trailer. Bank-specific branches choose the filler and
		/// values so that each line keeps the fixed width.
		/// </summary>
		private StringBuilder GerarCNAB_240()
		{
			StringBuilder arquivo = new StringBuilder();
			string linha;
			int qtdeRegistros;

			try
			{
				qtdeRegistros = 0;

				var boleto = _boletos.FirstOrDefault();

				// The file name is set before any line is written, so NomeArquivo is assigned even
				// if a later step throws. Banks without a case in GerarNomeArquivo keep whatever
				// name was set before.
				GerarNomeArquivo(ref boleto);

				//HEADER ARQUIVO REMESSA
				#region HEADER ARQUIVO REMESSA

				linha = string.Format("{0:000}", boleto.NumeroBanco);//1       BANCO
				linha += string.Format("{0}", "0000");//2     LOTE
				linha += string.Format("{0}", "0");//3	    REGISTRO
				linha += " ".PadLeft(9, ' ');//4         FILLER (POSICOES 8 A 16)
				
				// A tax id longer than 11 characters is treated as a company number (type 2),
				// otherwise as a personal one (type 1). The digits are expected without
				// punctuation.
				if (boleto.Emi_CNPJ.Length > 11)//5	 (1/2) TIPO INSCRICAO
					linha += "2";
				else
					linha += "1";

				linha += boleto.Emi_CNPJ.PadLeft(14, '0');//6 (2/3) INSCRICAO (CNPJ)

				linha += CodigoConvenioOuBeneficiario(ref boleto);//18	 (4/8) CODIGO CONVENIO BANCO

				linha += boleto.Agencia.PadLeft(5, '0');//23	 (6/9) AGENCIA

				// Banks 41, 748 and 341 leave the agency check digit blank in the file header. The
				// batch header below still writes it for them.
				if (boleto.NumeroBanco == 41 || boleto.NumeroBanco == 748 || boleto.NumeroBanco == 341)
					linha += " ";
				else
					linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoAgencia.PadRight(1, ' '), 0, 1);//24 (7/9) DIGITO VERIFICADOR DA AGENCIA

				// Bank 104 puts Convenio here in place of the account number and fills the rest
				// with zeros. Banks 91 and 136 use a 14-digit Convenio with no separate check
				// digit.
				if (boleto.NumeroBanco == 104)
				{
					linha += boleto.Convenio.PadRight(7, '0');//25	 (8/9) NUMERO CONTA NO BANCO
					linha += "0".PadRight(7, '0');//26	 Filler - Zeros na Remessa
				}else if (boleto.NumeroBanco == 91 || boleto.NumeroBanco == 136)
				{
					linha += boleto.Convenio.PadLeft(14, '0');//25	 (8/9) NUMERO CONTA NO BANCO
				}
				else
				{
					linha += boleto.Conta.PadLeft(12, '0');//25	 (8/9) NUMERO CONTA NO BANCO

					if (boleto.NumeroBanco == 341)
					{
						linha += " ";
						linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoConta.PadRight(1, ' '), 0, 1);//27	 (9/9) DIGITO VERIFICADOR DA CONTA

					}
					else if (boleto.NumeroBanco == 756)
					{
						linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoConta.PadRight(1, ' '), 0, 1);//27	 (9/9) DIGITO VERIFICADOR DA CONTA
						linha += "0";
					}
					else
					{
						linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoConta.PadRight(1, ' '), 0, 1);//27	 (9/9) DIGITO VERIFICADOR DA CONTA
						linha += " ";
					}
				}

				var empresa = Evvavex.Util.TextoHelper.RemoveAcentos(boleto.Emi_RazaoSocial);

				// The company name is cut to 30 characters once. The batch header reuses this
				// value further down.
				if (empresa.Length > 30)
					empresa = empresa.Substring(0, 30);

				linha += Evvavex.Util.TextoHelper.Substring(empresa, 0, 30).ToUpper().PadRight(30, ' ');

				linha += Evvavex.Util.TextoHelper.RemoveAcentos(FuncoesHelper.DescricaoBanco(boleto.NumeroBanco)).ToUpper().PadRight(30, ' ');//72 NOME DO BANCO

				linha += " ".PadLeft(10, ' '); //102 FILLER (EM BRANCO)

				linha += "1";//103 COD. REMESSA (POSICAO 143)

				// DateTime.Now is read separately for the date and the time, so the two can
				// disagree if the call crosses midnight.
				linha += string.Format("{0:ddMMyyyy}", DateTime.Now);// 104 Data Remessa(POSIÇÃO 144)

				linha += string.Format("{0:HHmmss}", DateTime.Now);//105 Hora Remessa

				linha += string.Format("{0:000000}", _sequenciaArquivo);//106

				// The layout version code depends on the bank. Bank 41 takes it from the slip's
				// own VersaoLayout, and bank 104 chooses by the length of Convenio.
				switch (boleto.NumeroBanco)
				{
					case 41:
						linha += boleto.VersaoLayout;
						break;
					case 237:
						linha += "084";
						break;
					case 341:
						linha += "040";
						break;
					case 748:
						linha += "081";
						break;
					case 91:
					case 136:
						linha += "085";
						break;
					case 756:
						linha += "081";
						break;
					// A 7-character Convenio for bank 104 selects layout 107. In the batch header
					// that same case writes zeros for the account, and the lot layout version
					// becomes 067.
					case 104:
						if (boleto.Convenio.Length == 7)
							linha += "107";
						else
							linha += "101";
						break;
					default:
						linha += "101";
						break;
				}//NÚMERO DA VERSÃO DO LAYOUT

				switch (boleto.NumeroBanco)
				{
					case 237:
						linha += "06250";
						linha += " ".PadLeft(69, ' ');
						break;
					case 104:
						linha += "00000";
						linha += " ".PadLeft(20, ' ');
						linha += "REMESSA-PRODUCAO".PadRight(20, ' ');
						linha += " ".PadLeft(29, ' ');
						break;
					case 341:
						linha += "00000";
						linha += " ".PadLeft(54, ' ');
						linha += "000";
						linha += " ".PadLeft(12, ' ');
						break;
					case 91:
					case 136:
						linha += "01600";
						linha += boleto.ParametroMovimento.PadRight(3, '0');
						linha += " ".PadLeft(66, ' ');
						break;
					case 756:
						linha += "00000";
						linha += " ".PadLeft(69, ' ');
						break;
					default:
						linha += "01600";
						linha += " ".PadLeft(69, ' ');
						break;
				}
				arquivo.AppendLine(linha);
				qtdeRegistros++;
				#endregion
				//HEADER DO LOTE

				#region HEADER DO LOTE
				linha = string.Format("{0:000}", boleto.NumeroBanco);//1	  3	 9	 Código do Banco
				linha += "0001";//4	  4	 89	 Número Sequencial do Lote
				linha += "1";//8   1  100  Código Operação
				linha += "R";//9	  1  91	 Tipo de Serviço de Cobrança Registrada
				linha += "01";//10  2  60
				
				// Banks 41, 104 and 341 write "00" in this two-character field, and every other
				// bank writes two spaces.
				if (boleto.NumeroBanco == 41 ||boleto.NumeroBanco == 104 || boleto.NumeroBanco == 341)
				{
					linha += "00";//11 2  21	 Forma de Lançamento Débito (Combinado entre o Cliente e o Banco)
				}
				else
				{
					linha += "  ";//Código Baixa + Numero de Dias para Baixa
				}

				switch (boleto.NumeroBanco)
				{
					case 41:
						linha += "020";//12  3  128	 Número da Versão do Layout do Lote
						break;
					case 237://Bradesco
						linha += "042";
						break;
					case 104://Caixa
						if (boleto.Convenio.Length == 7)
							linha += "067";
						else
							linha += "030";
						break;
					case 341://Itau
						linha += "030";
						break;
					case 748://Sicred
						linha += "040";
						break;
					case 91:
					case 136://Unicred
						linha += "044";
						break;
					case 756:
						linha += "040";
						break;
					default:
						linha += "060";
						break;
				}

				linha += " ";//14
				if (boleto.Emi_CNPJ.Length > 11)
					linha += "2";
				else
					linha += "1";
				linha += boleto.Emi_CNPJ.PadLeft(15, '0');//26	 (4/8) CNPJ DA EMPRESA

				if (boleto.NumeroBanco == 104)
				{
					linha += boleto.CodigoCedente.PadRight(7, '0');//31	 (8/9) CODIGO DO CEDENTE
					linha += "0".PadRight(13, '0');//38	 Filler - Zeros
				}
				else
				{
					linha += CodigoConvenioOuBeneficiario(ref boleto);//31 (8/9) CODIGO DO CEDENTE - CONVENIO
				}


				linha += boleto.Agencia.PadLeft(5, '0');//51	 (6/9) AGENCIA

				linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoAgencia.PadRight(1, ' '), 0, 1);//56	 (7/9) DIGITO VERIFICADOR DA AGENCIA

				if (boleto.NumeroBanco == 104)
				{
					// When Convenio has 7 digits, bank 104 writes zeros here and leaves the
					// agreement out of the batch header.
					if (boleto.Convenio.Length == 7)//Caso for convenio com 7 digitos o convenio fica no registro detalhe
						linha += "0000000";
					else
						linha += boleto.Convenio.PadRight(7, '0');//57	 (8/9) NUMERO CONTA NO BANCO

					linha += "0".PadRight(6, '0');//Filler - Zeros
					linha += "0";//57	 BRANCOS
				}
				else if (boleto.NumeroBanco == 91 || boleto.NumeroBanco == 136)
				{
					linha += boleto.Conta.PadLeft(13, '0');//25	 (8/9) NUMERO CONTA NO BANCO
					linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoConta.PadRight(1, ' '), 0, 1);
				}
				else
				{
					linha += boleto.Conta.PadLeft(12, '0');//57	 (8/9) NUMERO CONTA NO BANCO

					if (boleto.NumeroBanco == 341)
					{
						linha += " ";
						linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoConta.PadRight(1, ' '), 0, 1);//69	 (9/9) DIGITO VERIFICADOR DA CONTA

					}
					else
					{
						linha += Evvavex.Util.TextoHelper.Substring(boleto.DigitoConta.PadRight(1, ' '), 0, 1);//27	 (9/9) DIGITO VERIFICADOR DA CONTA
						linha += " ";
					}

				}

				linha += Evvavex.Util.TextoHelper.Substring(empresa, 0, 30).ToUpper().PadRight(30, ' ');//72	 NOME DO CEDENTE (EMPRESA)

				linha += " ".PadLeft(80, ' ');//102	 MENSAGEM

				linha += string.Format("{0:00000000}", _sequenciaArquivo);//182	 NUMERO REMESSA RETORNO

				linha += string.Format("{0:ddMMyyyy}", DateTime.Now);//190	 DATA GRAVACAO REMESSA/RETORNO

				switch (boleto.NumeroBanco)
				{
						case 91:
						case 136:
						linha += "0".PadLeft(10, '0');//198	 NUMERO DA SOLICITACAO DA ENTRADA DE COBRANÇA
						linha += " ".PadLeft(31, ' ');//199 BRANCOS 240 BRANCOS
						break;
					default:
						linha += "00000000";//198	 NUMERO DA SOLICITACAO DA ENTRADA DE COBRANÇA
						linha += " ".PadLeft(33, ' ');//199 BRANCOS 240 BRANCOS
						break;
				}

				arquivo.AppendLine(linha);
				qtdeRegistros++;
				#endregion

				//REGISTRO DETALHE SEGMENTO P

				#region REGISTRO DETALHE SEGMENTO P
				var numRegitroArquivo = 0;
				foreach (var item in _boletos)
				{
					numRegitroArquivo++;

					linha = string.Format("{0:000}", item.NumeroBanco);//1	  3	 9	 Código do Banco
					linha += "0001";//4	  4	 89	 Número Sequencial do Lote
					linha += "3";//8   1  99	 Tipo Registro / Segmento
					linha += string.Format("{0:00000}", numRegitroArquivo);//10  5  115 Nosso Número
					linha += "P";//10  5  115 Nosso Número
					linha += " ";//15	 1	171	 COD. REMESSA
					linha += "01";//16	  2	 101	 Código da Ocorrência – Movimento para Entrada
					linha += item.Agencia.PadLeft(5, '0');//18	 (6/9) AGENCIA
					linha += Evvavex.Util.TextoHelper.Substring(item.DigitoAgencia.PadRight(1, ' '), 0, 1); ;//21	 (7/9) DIGITO VERIFICADOR DA AGENCIA

					// The layout of the account and slip-number block differs by bank. Bank 104
					// writes the assignor code, while the other banks write the slip's own account
					// and check digit.
					switch (boleto.NumeroBanco)
					{
						case 237://Bradesco
							linha += item.Conta.PadLeft(12, '0');//23 (7) NUMERO DA CONTA
							linha += Evvavex.Util.TextoHelper.Substring(item.DigitoConta.PadRight(1, ' '), 0, 1);//35 (8) DIGITO DA CONTA
							linha += " ";
							linha += item.Carteira.PadLeft(3, '0');
							linha += "00000";//37 (9) ZERO
							linha += Evvavex.Util.TextoHelper.Substring(item.NossoNumero, 0, 12).PadRight(12, '0');
							if (item.CodigoCarteira > 0)
								linha += item.CodigoCarteira.ToString(); //57 CODIGO DA CARTEIRA
							else
								linha += CodigoCarteira(ref boleto);//57 CODIGO DA CARTEIRA

							linha += "1";//58 (13) FORMA DE CADASTRAMENTO
							linha += "2";//59 (14) TIPO DOCUMENTO

							switch (item.Emitente)
							{
								case UtilBoleto.Emitente.Cedente:
									linha += "2";
									// Inside the 237 and 104 cases this test is fixed by the
									// enclosing case. An Emitente value outside the two cases
									// writes nothing, which leaves the line two characters short.
									if (boleto.NumeroBanco == 104)
										linha += "0";
									else
										linha += "2";
									break;
								case UtilBoleto.Emitente.Banco:
									linha += "1";
									linha += "1";
									break;
								default:
									break;
							}

							break;
						case 104://Caixa
							linha += boleto.CodigoCedente.PadRight(7, '0');//23	 CODIGO DO CEDENTE
							linha += "0000000";//18	 (6/9) AGENCIA
							linha += "000";//21	 (7/9) DIGITO VERIFICADOR DO CEDENTE
							linha += item.Carteira;
							// Bank 104 skips the first two characters of NossoNumero and keeps the
							// next 15.
							linha += Evvavex.Util.TextoHelper.Substring(item.NossoNumero, 2, 15).PadRight(15, ' ');//23	 NUMERO DO BANCO

							if (item.CodigoCarteira > 0)
								linha += item.CodigoCarteira.ToString(); //57 CODIGO DA CARTEIRA
							else
								linha += CodigoCarteira(ref boleto);//57 CODIGO DA CARTEIRA

							linha += "1";//58 (13) FORMA DE CADASTRAMENTO
							linha += "2";//59 (14) TIPO DOCUMENTO

							switch (item.Emitente)
							{
								case UtilBoleto.Emitente.Cedente:
									linha += "2";
									if (boleto.NumeroBanco == 104)
										linha += "0";
									else
										linha += "2";
									break;
								case UtilBoleto.Emitente.Banco:
									linha += "1";
									linha += "1";
									break;
								default:
									break;
							}
							break;
						case 341:
							linha += item.Conta.PadLeft(12, '0');//23 (7) NUMERO DA CONTA
							linha += " ";
							linha += Evvavex.Util.TextoHelper.Substring(item.DigitoConta.PadRight(1, ' '), 0, 1);//35 (8) DIGITO DA CONTA
							linha += Evvavex.Util.TextoHelper.Substring(item.NossoNumero, 0, 20).PadRight(20, ' ');
							linha += "00000";//57 CODIGO DA CARTEIRA

							break;
						case 91:
						case 136:
							linha += item.Conta.PadLeft(12, '0');//23 (7) NUMERO DA CONTA
							linha += Evvavex.Util.TextoHelper.Substring(item.DigitoConta.PadRight(1, ' '), 0, 1);//35 (8) DIGITO DA CONTA
							linha += "0";//37 (9) ZERO
							linha += Evvavex.Util.TextoHelper.Substring(item.NossoNumero, 0, 11).PadRight(11, ' ');//38
							linha += " ".PadLeft(8, ' ');
							linha += item.Carteira.PadLeft(2, '0');
							linha += " ".PadLeft(4, ' ');
							break;
						case 756:
							linha += item.Conta.PadLeft(12, '0');//23 (7) NUMERO DA CONTA
							linha += Evvavex.Util.TextoHelper.Substring(item.DigitoConta.PadRight(1, ' '), 0, 1);//35 (8) DIGITO DA CONTA
							linha += " ";//37 (9) ZERO
							linha += Evvavex.Util.TextoHelper.Substring(item.NossoNumero, 0, 10).PadRight(10, '0');//38
							linha += "01";//48 BRANCOS
							linha += "01";//50 BRANCOS
							linha += "1";//52
							linha += "     ";
							linha += "1";//53
							linha += "0";//54
							linha += " ";//55
							linha += "2";//56
							linha += "2";//57
							break;
						default:
							linha += item.Conta.PadLeft(12, '0');//23 (7) NUMERO DA CONTA
							linha += Evvavex.Util.TextoHelper.Substring(item.DigitoConta.PadRight(1, ' '), 0, 1);//35 (8) DIGITO DA CONTA
							linha += " ";//37 (9) ZERO
							linha += Evvavex.Util.TextoHelper.Substring(item.NossoNumero, 0, 20).PadRight(20, ' ');//38
							if (item.CodigoCarteira > 0)
								linha += item.CodigoCarteira.ToString(); //57 CODIGO DA CARTEIRA
							else
								linha += CodigoCarteira(ref boleto);//57 CODIGO DA CARTEIRA

							linha += "1";//58 (13) FORMA DE CADASTRAMENTO
							linha += "2";//59 (14) TIPO DOCUMENTO

							switch (item.Emitente)
							{
								case UtilBoleto.Emitente.Cedente:
									linha += "2";
									if (boleto.NumeroBanco == 104)
										linha += "0";
									else
										linha += "2";
									break;
								case UtilBoleto.Emitente.Banco:
									linha += "1";
									linha += "1";
									break;
								default:
									break;
							}
							break;
					}

					// Bank 104 writes an 11-character document number followed by 4 blanks. Other
					// banks write 15 characters, so the column width is the same either way.
					if (boleto.NumeroBanco == 104)
					{
						linha += Evvavex.Util.TextoHelper.Substring(item.NumeroDocumento, 0, 11).PadRight(11, ' ');//61 NUMERO DO DOCUMENTO
						linha += " ".PadLeft(4, ' ');//72 BRANCOS 240 BRANCOS
					}
					else
					{
						linha += Evvavex.Util.TextoHelper.Substring(item.NumeroDocumento, 0, 15).PadRight(15, ' ');//61 NUMERO DO DOCUMENTO
					}
					
					linha += string.Format("{0:ddMMyyyy}", item.DataVencimento);//69 DATA DE VENCIMENTO DO TITULO
					// Amounts are written in cents with no decimal point, padded to 15 digits. A
					// Valor of 123.45 becomes 000000000012345.
					linha += string.Format("{0:000000000000000}", item.Valor * 100);//77 VALOR NOMINAL DO TITULO

					switch (boleto.NumeroBanco)
					{
						case 104://Caixa
							linha += "00000";//91 Agencia Cobradora
							linha += "0";//96 DV da Agencia cobradora
							linha += "02";//97 
							break;
						case 341:
							linha += "00000";//91 Agencia Cobradora
							linha += " ";//96 DV da Agencia cobradora
							linha += "01";//97 
							break;
						case 748:
							linha += "00000";//91 Agencia Cobradora
							linha += " ";//96 DV da Agencia cobradora
							linha += "03";//97 
							break;
						case 91:
						case 136:
							linha += "     ";//91 Agencia Cobradora
							linha += " ";//96 DV da Agencia cobradora
							linha += "N ";//97 
							break;
						case 756:
							linha += "00000";//91 Agencia Cobradora
							linha += " ";//96 DV da Agencia cobradora
							linha += "03";//97 
							break;
						default:
							linha += "00000";//91 Agencia Cobradora
							linha += " ";//96 DV da Agencia cobradora
							linha += "02";//97 
							break;
					}

					// An empty acceptance flag defaults to "N" and is stored back on the item.
					if (string.IsNullOrEmpty(item.Aceite))
						item.Aceite = "N";

					linha += item.Aceite;//98 ACEITE "N" OU "S"

					linha += string.Format("{0:ddMMyyyy}", item.DataDocumento);//99 DATA EMISSAO DO TITULO

					// A zero interest code is replaced with 3 on the caller's object. With
					// JurosMora > 0 that 3 is then written as the interest code.
					if (item.CodigoJurosMora == 0)
						item.CodigoJurosMora = 3;

					// Interest fields are written only when a rate is set. Otherwise each bank
					// writes its own no-interest code, with a blank or zero date and a zero
					// amount.
					if (item.JurosMora > 0)
					{
						//Codigo - 1=PORCENTO AO MES / 2=VALOR AO DIA
						linha += item.CodigoJurosMora.ToString();//107 CODIGO JUROS MORA
																 //DATA DO VENCIMENTO PARA JUROS DE MORA COM VALOR AO DIA/
						//Itaú, Banrisul, Unicred e Mercantil do Brasil - O campo Data Juros Mora (Registro tipo"3", posição 108 a 115),
						//caso seja escolhida a opção  "02" – Valor ao dia, vir informado com a mesma
						//Data do Vencimento e com o cálculo efetuado a partir desta data.*/
						switch (boleto.NumeroBanco)
						{
							// Banks 104 and 756 start charging interest the day after the due
							// date. Banks 91 and 136 leave the date blank, and the rest write
							// zeros.
							case 104:
								linha += string.Format("{0:ddMMyyyy}", item.DataVencimento.AddDays(1));
								break;
							case 91:
							case 136:
								linha += " ".PadLeft(8,' ');
								break;
							case 756:
								linha += string.Format("{0:ddMMyyyy}", item.DataVencimento.AddDays(1));
								break;
							default:
								linha += "00000000";
								break;
						}
						if (item.CodigoJurosMora == 1)//Percentual
						{
							// A percentage rate is turned into a money amount before it is
							// written, and item.JurosMora on the caller's object keeps the
							// rate. With Valor 200.00 and JurosMora 2, this writes 4.00, shown
							// as 000000000000400.
							var valorJurosMora = Evvavex.Util.ConversorHelper.Round((item.Valor * item.JurosMora / 100), 2);
							linha += string.Format("{0:000000000000000}", valorJurosMora * 100);//115 VALOR A SER COBRADO EM JUROS DE MORA
						}
						else//Valor ao dia
						{
							linha += string.Format("{0:000000000000000}", item.JurosMora * 100);//115 VALOR A SER COBRADO EM JUROS DE MORA
						}

					}
					else
					{
						switch (boleto.NumeroBanco)
						{
							case 756:
								linha += "0"; 
								break;
							default:
								linha += "3";
								break;
						}
						switch (boleto.NumeroBanco)
						{
							case 91:
							case 136:
								linha += " ".PadLeft(8, ' ');
								break;
							default:
								linha += "00000000";
								break;
						}
						linha += "000000000000000";//115 VALOR A SER COBRADO EM JUROS DE MORA
					}

					//Código do Desconto: "0" = Sem desconto; "1" = Valor Fixo Até a Data Informada; "2" = Percentual até a Data Informada; "3" = Vide Observação.
					linha += item.CodigoDesconto.ToString();
					// A discount date is written only when a discount code is set. The due date is
					// used as the deadline.
					if (item.CodigoDesconto > 0)
						linha += string.Format("{0:ddMMyyyy}", item.DataVencimento);//123 DATA DO 1o.DESCONTO
					else
						linha += "00000000";//123 DATA DO 1o.DESCONTO
					// The first discount amount is DescontoAntecipacao divided by 30, rounded to 2
					// places, then written in cents. A value of 30.00 is written as
					// 000000000000100.
					linha += string.Format("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(item.DescontoAntecipacao / 30, 2) * 100);//131 VALOR A SER CONCEDIDO DE DESCONTO


					//Itaú - O campo Valor/Percentual/Data do 2o. Desconto (Registro tipo "3", posição 131 a 145), caso a opção "2ª DESCONTO" seja UTILIZADA, vir informado com Zeros.
					if (boleto.NumeroBanco == 91 || boleto.NumeroBanco == 136)
						linha += "               ";//131 VALOR A SER CONCEDIDO DE DESCONTO
					else
						linha += "000000000000000";//131 VALOR A SER CONCEDIDO DE DESCONTO

					linha += string.Format("{0:000000000000000}", Evvavex.Util.ConversorHelper.Round(item.ValorAbatimento, 2) * 100);//146 VALOR DO ABATIMENTO

					//Itaú - O campo Número da Fatura/Duplicata (Registro tipo "3", posição 147 a 161) SOMENTE poderá ser utilizado para campanhas especiais, com autorização prévia do Banco e com as demais opções desativadas.
					linha += Evvavex.Util.TextoHelper.Substring(item.NumeroDocumento, 0, 25).PadRight(25, ' ');//161  NUMERO DA FATURA-DUPLICATA


					// A positive protest code is written with its day count padded to two digits.
					// Otherwise the code becomes 3 and the day count 00.
					if (item.CodigoProtesto>0)
					{
						linha += item.CodigoProtesto.ToString();//174 CODIGO PARA PROTESTO
						linha += string.Format("{0:00}", item.NumeroDiasProtesto);//180  NUMERO DE DIAS PARA PROTESTO
					}
					else
					{
						// A missing protest code is written as 3 and stored back on the item. The
						// bank 104 branch below then reads CodigoProtesto == 3 and writes "1".
						item.CodigoProtesto = 3;
						linha += item.CodigoProtesto.ToString();//174 CODIGO PARA PROTESTO
						linha += "00";//180  NUMERO DE DIAS PARA PROTESTO
					}


					switch (boleto.NumeroBanco)
					{
						case 237://BRADESCO
							linha += "1";
							break;
						case 104://CAIXA
							if (item.CodigoProtesto == 3)
							{
								linha += "1";
							}
							else
							{
								linha += "2";
							}
							break;
						case 91:
						case 136://UNICRED
							linha += " ";
							break;
						case 748:
							linha += "1";
							break;
						case 756:
							linha += "0";
							break;
						default:
							linha += "0";
							break;
					}

					switch (boleto.NumeroBanco)
					{
							case 91:
						case 136://Unicred
							linha += "   ";
							break;
						case 237:
						case 748://Baixa
							linha += "060";
							break;
						case 756://Baixa
							linha += "   ";
							break;
						default:
							linha += "000";
							break;
					}
					

					linha += "09";//184 NUMERO DA MOEDA

					// Bank 41 with layout version "103" writes its own fixed values in these
					// fields. Every other case writes zeros and a blank.
					if (boleto.NumeroBanco == 41 && boleto.VersaoLayout.Equals("103"))
					{
						linha += "0000805076"; //186	 (11/22) LIVRE
						linha += "1";//196	 (23/8)	  USO COAGIS
					}
					else
					{
						linha += "0000000000"; //186	 (11/22) LIVRE
						linha += " ";//296	 (23/8)	  USO COAGIS
					}

			

					arquivo.AppendLine(linha);
					qtdeRegistros++;

					#region REG SEGMENTO Q - DADOS DO PAGADOR
					// P, Q and R segments share one running sequence across the whole batch, so
					// each slip takes two numbers, or three when it carries a fine. The trailers
					// below derive their counts from this counter.
					numRegitroArquivo++;
					linha = string.Format("{0:000}", boleto.NumeroBanco);//1	  3	 9	 Código do Banco
					linha += "0001";//4	  4	 89	 Número Sequencial do Lote
					linha += "3";//8   1  99	 Tipo Registro / Segmento
					linha += string.Format("{0:00000}", numRegitroArquivo);//10  5  115 Nosso Número
					linha += "Q";//10  5  115 Nosso Número
					linha += " ";//15	 1	171	 COD. REMESSA
					linha += "01";//16	  2	 101	 Código da Ocorrência – Movimento para Entrada

					// The payer's type is chosen by the same 11-character rule as the issuer.
					// Gerar has already rejected an empty tax id.
					if (item.Cli_CPFCNPJ.Length > 11)//7	 (1/2) TIPO INSCRICAO
						linha += "2";
					else
						linha += "1";
					linha += item.Cli_CPFCNPJ.PadLeft(15, '0');//18	 (4/8) CNPJ DA EMPRESA

					var pagador_NomeRazaoSocial = Evvavex.Util.TextoHelper.RemoveAcentos(item.Cli_NomeRazaoSocial);
					
					if (pagador_NomeRazaoSocial.Length > 40) pagador_NomeRazaoSocial = pagador_NomeRazaoSocial.Substring(0, 40);
					
					linha += pagador_NomeRazaoSocial.ToUpper().PadRight(40, ' ');//31 NOME DO CEDENTE (EMPRESA)


					// Street, number and complement are joined with spaces and trimmed, with
					// accents removed, then cut to 40 characters.
					var pagador_Enderedo = Evvavex.Util.TextoHelper.RemoveAcentos(string.Format("{0} {1} {2}", item.Cli_Endereco, item.Cli_Numero, item.Cli_Complemento).Trim());
					if (pagador_Enderedo.Length > 40) pagador_Enderedo = pagador_Enderedo.Substring(0, 40);
					linha += pagador_Enderedo.ToUpper().PadRight(40, ' ');//71 ENDERECO
					
					var pagador_Bairro = Evvavex.Util.TextoHelper.RemoveAcentos(item.Cli_Bairro);
					if (pagador_Bairro.Length > 15) pagador_Bairro = pagador_Bairro.Substring(0, 15);
					linha += pagador_Bairro.ToUpper().PadRight(15, ' ');//111 BAIRRO
					
					// Only the digits of the postal code are kept, padded to 8 on the right. A
					// code that still has more than 8 digits after this would widen the line.
					linha += Evvavex.Util.TextoHelper.SomenteNumeros(item.Cli_CEP).PadRight(8, ' ');//126 CEP
					
					var pagador_Cidade = Evvavex.Util.TextoHelper.RemoveAcentos(item.Cli_Cidade); 
					if (pagador_Cidade.Length > 15) pagador_Cidade = pagador_Cidade.Substring(0, 15);
					linha += pagador_Cidade.ToUpper().PadRight(15, ' ');//134 CIDADE
					
					linha += item.Cli_Estado.PadRight(2, ' ');//149 ESTADO

					// The guarantor block is filled only when a guarantor name exists. Otherwise
					// the type, the tax id and the name are all written as zeros or blanks.
					if (!string.IsNullOrEmpty(item.Aval_NomeRazaoSocial))
					{
						if (item.Aval_CPFCNPJ.Length > 11)//151	 (1/2) TIPO INSCRICAO
							linha += "2";
						else
							linha += "1";
						linha += item.Aval_CPFCNPJ.PadLeft(15, '0');//152	 (4/8) CNPJ DA EMPRESA
						var sacador_NomeRazaoSocial = Evvavex.Util.TextoHelper.RemoveAcentos(item.Aval_NomeRazaoSocial);
						if (sacador_NomeRazaoSocial.Length > 40) sacador_NomeRazaoSocial = sacador_NomeRazaoSocial.Substring(0, 40);
                        linha += sacador_NomeRazaoSocial.ToUpper().PadRight(40, ' ');//167 NOME DO SACADOR
					}
					else
					{
						linha += "0";//151	 (1/2) TIPO INSCRICAO
						linha += "000000000000000";//152	 (4/8) CNPJ DA EMPRESA
						linha += " ".PadLeft(40, ' ');//167 NOME DO SACADOR
					}

					//240 Brancos
					if (boleto.NumeroBanco == 104)
					{
						linha += " ".PadLeft(31, ' ');//207 Brancos
					}else if (boleto.NumeroBanco == 91 || boleto.NumeroBanco == 136)
						linha += " ".PadLeft(31, ' ');//207 Brancos
					else
					{
						linha += "000";//207 	 (62/68)	 Código Banco Correspondente na Compensação
						linha += " ".PadLeft(28, ' ');
					}
							

						
					arquivo.AppendLine(linha);
					qtdeRegistros++;
					#endregion


					//Verifica se contem multa
					if (item.Multa > 0)
					{
						// The R segment is written only when Multa is positive. A slip without a
						// fine takes only the P and Q sequence numbers.
						numRegitroArquivo++;
						linha = string.Format("{0:000}", item.NumeroBanco);//1	  3	 9	 Código do Banco
						linha += "0001";//4	  4	 89	 Número Sequencial do Lote
						linha += "3";//8   1  99	 Tipo Registro / Segmento
						linha += string.Format("{0:00000}", numRegitroArquivo);//10  5  115 Nosso Número
						linha += "R";//10  5  115 Nosso Número
						linha += " ";//15	 1	171	 COD. REMESSA
						linha += "01";//16	  2	 101	 Código da Ocorrência – Movimento para Entrada

						switch (boleto.NumeroBanco)
						{
							case 91:
							case 136:
								linha += " ".PadRight(48,' ');//18  48  66  DESCONTO 2, 3 OU BONIFICAÇÃO POR DIA
								break;
							case 748:
								linha += "0".PadRight(48, '0');//18  48  66  DESCONTO 2, 3 OU BONIFICAÇÃO POR DIA
								break;
							case 756:
								linha += "0".PadRight(48, '0');//18  48  66  DESCONTO 2, 3 OU BONIFICAÇÃO POR DIA
								break;
							default:
								linha += "0";//18  48  66  DESCONTO 2, 3 OU BONIFICAÇÃO POR DIA
								linha += "0".PadRight(47, '0');//18  48  66  DESCONTO 2, 3 OU BONIFICAÇÃO POR DIA
								break;
						}
						

						linha += "2";//66 1 67 TIPO DE PGTO APOS O VCTO COM JUROS E MULTA (1-VALOR FIXO, 2 - PERCENTUAL)
						if (boleto.NumeroBanco == 91 || boleto.NumeroBanco == 136)
							linha += " ".PadRight(8, ' ');//68 8 75  DATA PAGTO APÓS O VENCTO , COM JUROS E MULTA
						else if (boleto.NumeroBanco == 41 || boleto.NumeroBanco == 104 || boleto.NumeroBanco == 756)
							if (boleto.NumeroBanco == 41 && boleto.VersaoLayout.Equals("103"))
							{
								linha += "00000000";
							}
							else
							{
								linha += string.Format("{0:ddMMyyyy}", item.DataVencimento.AddDays(1));
							}
						else
							linha += string.Format("{0:ddMMyyyy}", item.DataVencimento);


						//Caso informe percentual antecipado ao invez do valor antecipado é neceessário
						//multiplicar por 10
						if (boleto.NumeroBanco == 41 && boleto.VersaoLayout.Equals("040"))
							linha += string.Format("{0:000000000000000}", item.Multa * 10);//VALOR PAGTO COM JUROS E MULTA
						else
							linha += string.Format("{0:000000000000000}", item.Multa * 100);//VALOR PAGTO COM JUROS E MULTA


						switch (boleto.NumeroBanco)
						{
							case 104:
								linha += " ".PadRight(151, ' ');//169  FILLER (BRANCOS) 
								break;
							case 237:
								linha += " ".PadRight(110, ' ');//169  FILLER (BRANCOS) 
								linha += "0".PadRight(16, '0');//18 19 18 VLR DO CRÉDITO PARCELA (99999999999999V99)
								linha += " ";//18 19 18 INDICATIVO DECIMAIS
								linha += "0".PadRight(12, '0');//6 12 6 QTDADE DE PARCELAS DA NEGOCIAÇÃO OU ZEROS, A . 
								linha += "  ";//38 1 17 INDICATIVO DO CRÉDITO BANCÁRIO: '3'- CRÉDITO (CORTESIA), '4' DÉBITO (COBRANÇA)
								linha += "2";
								linha += " ".PadRight(9, ' ');//FILLER - BRANCOS
								break;
							case 91:
							case 136:
								linha += " ".PadRight(151, ' ');//169  FILLER (BRANCOS) 
								break;
							default:
								linha += " ".PadRight(110, ' ');//169  FILLER (BRANCOS) 
								linha += "0".PadRight(16, '0');//18 19 18 VLR DO CRÉDITO PARCELA (99999999999999V99)
								linha += " ";//18 19 18 INDICATIVO DECIMAIS
								linha += "0".PadRight(12, '0');//6 12 6 QTDADE DE PARCELAS DA NEGOCIAÇÃO OU ZEROS, A . 
								linha += "  ";//38 1 17 INDICATIVO DO CRÉDITO BANCÁRIO: '3'- CRÉDITO (CORTESIA), '4' DÉBITO (COBRANÇA)
								linha += "0";
								linha += " ".PadRight(9, ' ');//FILLER - BRANCOS
								break;
						}
						
						

							
						arquivo.AppendLine(linha);
						qtdeRegistros++;
					}

				}
				#endregion

				// The total of all slips is rounded to cents before it is converted. Only banks
				// outside the 748, 756, 91 and 136 case write it into the batch trailer.
				decimal valorTotalBoletos = Evvavex.Util.ConversorHelper.Round(_boletos.Sum(x => x.Valor), 2);


				//TRAILER LOTE
				#region TRAILER LOTE
				linha = string.Format("{0:000}", boleto.NumeroBanco);//1	  3	 9	 Código do Banco
				linha += "0001";//4	  4	 89	 Número Sequencial do Lote
				linha += "5";//8   1  99	 Tipo Registro / Segmento
				linha += " ".PadRight(9, ' ');//8   1  99	 Tipo Registro / Segmento

				if (boleto.NumeroBanco == 104)
				{
					// For bank 104 the count is qtdeRegistros, which is incremented for the file
					// header, batch header and every detail record but not for the batch trailer.
					// It therefore differs from the numRegitroArquivo + 2 used by the other banks.
					linha += string.Format("{0:000000}", qtdeRegistros);
				}
				else
				{
					// The batch count is the detail records plus two, for the batch header and
					// this trailer. numRegitroArquivo counts every P, Q and optional R segment, so
					// three slips with one fine give 7 detail records and 000009 here.
					linha += string.Format("{0:000000}", numRegitroArquivo + 2);
				}

				switch (boleto.NumeroBanco)
				{
					case 748:
						linha += "000000";// 47/52 QTDE COBRANÇA ED vinculada
						linha += "00000000000000000";// 53/69 VALOR COBRANÇA ED vinculada
						break;
					case 756:
						linha += "000000";// 47/52 QTDE COBRANÇA ED vinculada
						linha += "00000000000000000";// 53/69 VALOR COBRANÇA ED vinculada
						break;
					case 91:
					case 136:
						linha += "000000";// 47/52 QTDE COBRANÇA ED vinculada
						linha += "00000000000000000";// 53/69 VALOR COBRANÇA ED vinculada
						break;
					default:
						linha += string.Format("{0:000000}", _boletos.Count);// 47/52 QTDE COBRANÇA ED vinculada
						linha += string.Format("{0:00000000000000000}", valorTotalBoletos * 100);// 53/69 VALOR COBRANÇA ED vinculada
						break;
				}

				linha += "0".PadRight(6, '0');// 70/75  QTDE COBRANÇA ED vinculada
				linha += "0".PadRight(17, '0');// 76/92 VALOR COBRANÇA ED vinculada
				linha += "0".PadRight(6, '0');// 93/98 QTDE COBRANÇA ED vinculada
				linha += "0".PadRight(17, '0');// 99/115 VALOR COBRANÇA ED vinculada


				if (boleto.NumeroBanco == 104)
				{
					linha += " ".PadRight(6, ' ');// 70/75  QTDE COBRANÇA ED vinculada
					linha += " ".PadRight(17, ' ');// 76/92 VALOR COBRANÇA ED vinculada
				}
				else
				{
					linha += "0".PadRight(6, '0');// 70/75  QTDE COBRANÇA ED vinculada
					linha += "0".PadRight(17, '0');// 76/92 VALOR COBRANÇA ED vinculada
				}

				if (boleto.NumeroBanco == 91 || boleto.NumeroBanco == 136)
					linha += "0".PadRight(8, '0');// AVISO LOTE ZERADO
				else
					linha += " ".PadRight(8, ' ');// AVISO LOTE ZERADO
				linha += " ".PadRight(117, ' ');// 108/240 COMPLEMENTO DO REGITRO

				arquivo.AppendLine(linha);
				#endregion

				//TRAILER ARQUIVO REMESSA
				#region TRAILER ARQUIVO REMESSA
				linha = string.Format("{0:000}", boleto.NumeroBanco);//1	  3	 9	 Código do Banco
				linha += "9999";//4	  4	 89	 Número Sequencial do Lote
				linha += "9";//8   1  99	 Tipo Registro / Segmento
				linha += " ".PadRight(9, ' ');//EM BRANCO
				linha += "000001";//QUANTIDADE LOTES
				// The file count adds four to the detail records: file header, batch header, batch
				// trailer and file trailer. With 7 detail records this writes 000011.
				linha += string.Format("{0:000000}", numRegitroArquivo + 4);//QUANTIDADE DE REGISTRO NO LOTE

				if (boleto.NumeroBanco == 104)
				{
					linha += " ".PadRight(6, ' ');
				}
				else
				{
					linha += "0".PadRight(6, '0');//QUANTIDADE DE CONTAS PARA CONCILIAÇÃO(LOTES)
				}

				linha += " ".PadRight(205, ' ');//EM BRANCO

				arquivo.AppendLine(linha);
				#endregion
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message, ex);
			}
			return arquivo;
		}
		/// <summary>
		/// This method always returns null, so CNAB_400 produces no file.
		/// </summary>
		private StringBuilder GerarCNAB_400()
		{
			return null;
		}

		private void GerarNomeArquivo(ref MV_Boleto boleto)
		{
			// Banks 8, 33, 351, 353, 275, 399, 422, 655 and 745, and any unknown bank, set no name
			// or extension here.
			switch (Evvavex.Util.ConversorHelper.Int(boleto.NumeroBanco))
			{
				case 1:
					//Código do Cliente + Carteira + Mês Referência + Dia com dois dígitos + .CRM
					NomeArquivo = string.Format("{0}{1}{2}{3}.CRM", boleto.CodigoCedente, boleto.Carteira, UtilBoleto.FuncoesHelper.MesArquivo(), string.Format("{0:dd}", DateTime.Now));
					ExtencaoArquivo = Extencion.CRM;
					break;
				case 41:
					//Código do Cliente + Carteira + Mês Referência + Dia com dois dígitos + .CRM
					NomeArquivo = string.Format("{0}{1}{2}{3}.CRM", boleto.CodigoCedente, boleto.Carteira, UtilBoleto.FuncoesHelper.MesArquivo(), string.Format("{0:dd}",DateTime.Now));
					ExtencaoArquivo = Extencion.CRM;
					break;
				case 8:
				case 33:
				case 351:
				case 353:
					break;
				case 91:
				case 136:
					// Banks 91 and 136 build names like
					// R240A_<cedente>_<cooperativa>_<ddMMyyyy>_<seq>.REM. The sequence is padded
					// to two digits.
					NomeArquivo = string.Format("{0}{1}{2}{3}{4}.REM"
						, "R240A_"
						, boleto.CodigoCedente.PadLeft(10,'0')	+ "_"
						, boleto.Cooperativa.PadLeft(4, '0') + "_" 
						, string.Format("{0:ddMMyyyy}", DateTime.Now) + "_" 
						, string.Format("{0:00}", _sequenciaArquivo));
					ExtencaoArquivo = Extencion.REM;
					break;
				case 104:
					NomeArquivo = string.Format("{0}{1}{2}.REM",  UtilBoleto.FuncoesHelper.MesArquivo(), string.Format("{0:dd}", DateTime.Now), string.Format("{0:000000}", _sequenciaArquivo));
					ExtencaoArquivo = Extencion.REM;
					break;
				case 237:
					NomeArquivo = string.Format("CB{0}{1}.REM", string.Format("{0:ddMM}", DateTime.Now), string.Format("{0:00}", _sequenciaArquivo));
					ExtencaoArquivo = Extencion.REM;
					break;
				case 275:
					break;
				case 341:
					NomeArquivo = string.Format("{0}{1}{2}.CRM", UtilBoleto.FuncoesHelper.MesArquivo(), string.Format("{0:dd}", DateTime.Now), string.Format("{0:0000}", _sequenciaArquivo));
					ExtencaoArquivo = Extencion.CRM;
					break;
				case 399:
					break;
				case 422:
					break;
				case 655:
					break;
				case 745:
					break;
				case 748:
					NomeArquivo = string.Format("{0}{1}{2}.CRM", boleto.CodigoCedente,  UtilBoleto.FuncoesHelper.MesArquivo(), string.Format("{0:dd}", DateTime.Now));
					ExtencaoArquivo = Extencion.CRM;
					break;
				case 756:
					// Substring(0,5) throws if CodigoCedente has fewer than 5 characters. That
					// exception surfaces through Gerar's rethrow.
					NomeArquivo = string.Format("{0}{1}{2}.REM", boleto.CodigoCedente.Substring(0,5), UtilBoleto.FuncoesHelper.MesArquivo(), string.Format("{0:dd}", DateTime.Now));
					ExtencaoArquivo = Extencion.REM;
					break;
				default:
					break;
			}
		}
		/// <summary>
		/// Returns the agreement or assignor field used in the file and batch headers. Every branch
		/// that sets it produces 20 characters, and banks without a case return an empty string.
		/// </summary>
		private string CodigoConvenioOuBeneficiario(ref MV_Boleto boleto)
		{
			string codigo = string.Empty;
			switch (Evvavex.Util.ConversorHelper.Int(boleto.NumeroBanco))
			{
				case 1:
					// For bank 1 this builds the agreement as 9 zero-padded digits, then "0014",
					// then the wallet, padded on the right to 20 characters.
					codigo = string.Format("{0}0014{1}", string.Format("{0:000000000}", Evvavex.Util.ConversorHelper.Int(boleto.Convenio)), boleto.Carteira).PadRight(20, ' ');
					break;
				case 41:
					codigo = boleto.CodigoCedente.PadRight(20, '0');
					break;
				case 8:
				case 33:
				case 351:
				case 353:
					break;
				case 91:
				case 136:
					codigo = " ".PadRight(20, ' ');
					break;
				case 104:
					codigo = "0".PadRight(20, '0');
					break;
				case 237:
					codigo = boleto.Convenio.PadLeft(20, '0');
					break;
				case 275:
					break;
				case 341:
					//Apenas utilizar com o conteúdo de 12 a 19 do campo nosso número.
					codigo = " ".PadRight(20, ' ');
					break;
				case 399:
					break;
				case 422:
					break;
				case 655:
					break;
				case 745:
					break;
				case 748:
					codigo = " ".PadRight(20, ' ');
					break;
				case 756:
					codigo = " ".PadRight(20, ' ');
					break;
				default:
					break;
			}
			return codigo;
		}
		/// <summary>
		/// This fallback code is used only when a slip has no positive CodigoCarteira. Banks
		/// without a value here contribute an empty string.
		/// </summary>
		private string CodigoCarteira(ref MV_Boleto boleto)
		{
			string codigo = string.Empty;
			switch (boleto.NumeroBanco)
			{
				case 1:
					codigo = "7";
					break;
				case 41:
					codigo = "1";
					break;
				case 8:
					break;
				case 33:
					break;
				case 351:
					break;
				case 353:
					break;
				case 91:
				case 136:
					break;
				case 104:
					codigo = "1";
					break;
				case 237:
					codigo = "1";
					break;
				case 275:
					break;
				case 341:
					break;
				case 399:
					break;
				case 422:
					break;
				case 655:
					break;
				case 745:
					break;
				case 748:
					codigo = "1";
					break;
				case 756:
					break;
				default:
					break;
			}
			return codigo;
		}
	}
}
