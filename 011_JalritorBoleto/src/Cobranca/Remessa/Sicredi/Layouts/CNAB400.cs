using System;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.Boleto.Entidades;
using Jalritor.Boleto.Cobranca.Entidades;
using Jalritor.Boleto.Cobranca.UtilBoleto;

namespace Jalritor.Boleto.Cobranca.Remessa.Sicredi.Layouts
{
	internal class CNAB400
	{

		#region :: Construtor ::

		private MV_RemessaBoleto _remessaBoleto;

		internal CNAB400(MV_RemessaBoleto remessaBoleto)
		{
			_remessaBoleto = remessaBoleto;
		}

		#endregion

		#region :: Métodos ::

		internal MV_Arquivo Gerar()
		{
			var retorno = new MV_Arquivo();
			try
			{
				// Naming and header or trailer data all come from the first slip. An empty slip
				// list leaves this null, and the name or header then throws.
				var boleto = _remessaBoleto.Boletos.FirstOrDefault();

				// Any other file type leaves Nome and Extensao unset, and the content is still
				// generated.
				switch (_remessaBoleto.TipoArquivo)
				{
					case TipoArquivo.Sistema:
						// The name takes the first five characters of the first slip's company
						// code, the month code and today's day, e.g. code "12345" on the 7th gives
						// "12345" + month + "07.CRM".
						retorno.Nome = string.Format("{0}{1}{2:dd}.CRM", TextoHelper.Substring(boleto.CodigoCedente, 0, 5), FuncoesHelper.MesArquivo(), DateTime.Now);
						retorno.Extensao = Extencion.CRM;
						break;
					case TipoArquivo.Finnet:
						// The Finnet name packs the bank number padded to three digits, the
						// account, today's date as ddMMyy and the file counter, e.g. bank 748 on 7
						// March 2024 gives "COB.748.<account>070324<seq>.REM".
						retorno.Nome = String.Format("COB.{0:000}.{1}{2:ddMMyy}{3}.REM", boleto.NumeroBancoNomenclaturaFinnet, boleto.ContaCedenteNomenclaturaFinnet, DateTime.Now, _remessaBoleto.SequencialCobrancaFinnet);
						retorno.Extensao = Extencion.REM;
						break;
				}

				retorno.Conteudo = GerarRemessa(boleto);
				if (_remessaBoleto.GravarArquivo) retorno.Diretorio = FuncoesHelper.GravarArquivoDisco(retorno.Conteudo, retorno.Nome, retorno.Extensao);
			}
			catch (Exception ex)
			{
				// Rethrows with the same message and keeps the original exception as inner.
				throw new Exception(ex.Message, ex);
			}
			return retorno;
		}

		private string GerarRemessa(MV_Boleto boleto)
		{
			var conteudo = new StringBuilder();
			// A single counter runs through every record by ref. The header is 1, detail records
			// follow in write order, and the trailer carries the total line count.
			var sequencial = 0;

			// Get Header
			conteudo.AppendLine(GerarHeader(boleto, ref sequencial));
            
            // Get Detalhe
            conteudo.Append(GerarDetalhe(ref sequencial));

			// Get Final
			conteudo.AppendLine(GerarTrailer(boleto, ref sequencial));

			return conteudo.ToString();
        }


        /// <summary>
        /// Header field widths add up to exactly 400 columns, so any change to one width must be
        /// balanced by another.
        /// </summary>
        string GerarHeader(MV_Boleto boleto, ref int sequencial)
        {
            var conteudo = new StringBuilder();
            sequencial++;

            conteudo.Append("0"); // 001-001 ID Registro
            conteudo.Append("1"); // 002-002 Código da Remessa
            conteudo.Append("REMESSA"); // 003-009 Literal Remessa
            conteudo.Append("01"); // 010-011 Código do Serviço
            conteudo.Append("COBRANCA".FormataCampo(15, " ", AlinhametoValor.Esquerda)); // 012-026 Literal Cobrança
            conteudo.Append(boleto.CodigoCedente.FormataCampo(5, "0", AlinhametoValor.Direita)); // 027-031 Código Empresa
            conteudo.Append(boleto.Emi_CNPJ.FormataCampo(14, "0", AlinhametoValor.Direita)); // 032-045 CNPJ Cliente
            conteudo.Append(" ".FormataCampo(31, " ", AlinhametoValor.Esquerda)); // 046-076 Brancos
            conteudo.Append(boleto.NumeroBanco.ToString().FormataCampo(3, "0", AlinhametoValor.Direita)); // 077-079 Código do Banco
			conteudo.Append("SICREDI".FormataCampo(15, " ", AlinhametoValor.Esquerda));// 080-094 Nome de Banco
            conteudo.AppendFormat("{0:yyyyMMdd}", DateTime.Now); // 095-102 Data de Gravação
            conteudo.Append("        "); // 103-110 Brancos
            conteudo.AppendFormat("{0:0000000}", _remessaBoleto.SequenciaArquivo);// 111-117 Número da Remessa
            conteudo.Append(" ".FormataCampo(273, " ", AlinhametoValor.Esquerda)); // 118-390 Brancos
            conteudo.Append("2.00"); // 391-394 Versão Layout
            conteudo.AppendFormat("{0:000000}", sequencial); // 395-400 Seqüencial do Registro no Arquivo

            return conteudo.ToString();
        }

		string GerarDetalhe(ref int sequencial)
		{
			var conteudo = new StringBuilder();
			foreach (var boleto in _remessaBoleto.Boletos)
			{
				// Detalhe Boleto
				conteudo.AppendLine(GerarDetalheBoleto(boleto, ref sequencial));

                // Abatimento
                if (boleto.ValorAbatimento > 0)
                    conteudo.AppendLine(GerarDetalheBoleto(boleto, ref sequencial, true));

                // Informações do Sacardor/Avalista
                if (!string.IsNullOrWhiteSpace(boleto.Aval_CPFCNPJ))
					conteudo.AppendLine(GerarRegistroSacadorAvalista(boleto, ref sequencial));
			}

			return conteudo.ToString();
		}

		/// <summary>
		/// The same slip is written twice when a discount exists. Only the movement code and the
		/// discount amount differ between the two.
		/// </summary>
		string GerarDetalheBoleto(MV_Boleto boleto, ref int sequencial, bool abatimento = false)
		{
			var conteudo = new StringBuilder();
			sequencial++;

			conteudo.Append("1"); // 001 Identificação Registro
			conteudo.Append("A"); // 002 Tipo de Cobrança
			conteudo.Append("A"); // 003 Tipo de Cobrança
			conteudo.Append("A"); // 004 Código de Impressão
			conteudo.Append(" ".FormataCampo(12, " ", AlinhametoValor.Esquerda)); // 005 Conta Cobrança
			conteudo.Append("A"); // 006 Tipo de Emissão

			switch (boleto.CodigoDesconto)
			{
				case 1: conteudo.Append("A"); break;
				case 2: conteudo.Append("B"); break;
				default: conteudo.Append("B"); break;
			}
			switch (boleto.CodigoJurosMora)
			{
				case 1: conteudo.Append("A"); break;
				case 2: conteudo.Append("B"); break;
				default: conteudo.Append("B"); break;
			}

			conteudo.Append(" ".FormataCampo(28, " ", AlinhametoValor.Esquerda)); // 009 Mensagem
			conteudo.Append(boleto.NossoNumero.FormataCampo(9, " ", AlinhametoValor.Esquerda)); // 010 Nosso Número
			conteudo.Append(" ".FormataCampo(6, " ", AlinhametoValor.Esquerda)); // 011 Contrato de Cobrança
			conteudo.AppendFormat("{0:yyyyMMdd}", DateTime.Now); // 012 Data de Emissão
			conteudo.Append(" "); // 013 Eletrônico

			switch (boleto.Emitente)
			{
				case UtilBoleto.Emitente.Cedente: conteudo.Append("N"); break;
				case UtilBoleto.Emitente.Banco: conteudo.Append("S"); break;
			}

			conteudo.Append(" "); // 014 Função Emissão Bloqueto
			switch (boleto.Emitente)
			{
				case UtilBoleto.Emitente.Cedente: conteudo.Append("B"); break;
				case UtilBoleto.Emitente.Banco: conteudo.Append("A"); break;
			}

			conteudo.Append("00"); // 015 Número de Parcelas do Carnê
			conteudo.Append("00"); // 016 Número Sequencial do Carnê

			conteudo.Append("    "); // 017 Valor do Desconto 2
			// The daily discount is the percentage of the amount spread over 30 days, in cents.
			// For example, 300.00 at 3% gives 9.00/30 = 0.30, which is written as "0000000030".
			if (boleto.DescontoAntecipacao > 0)
                conteudo.AppendFormat("{0:0000000000}", ((boleto.Valor * boleto.DescontoAntecipacao / 100) / 30 * 100)); // 018 Valor de Desconto por dia de Antecipação
            else
                conteudo.Append("0000000000");
            // The fine is written as a four-digit value in hundredths, so 2 becomes "0200".
            conteudo.AppendFormat("{0:0000}", (boleto.Multa * 100)); // 019 Valor da Multa
			conteudo.Append(" ".FormataCampo(12, " ", AlinhametoValor.Esquerda)); // 020 Brancos
            if (abatimento)// 021 Código de Movimento
                conteudo.Append("04");
            else
                conteudo.Append("01");
            conteudo.Append(boleto.NumeroDocumento.FormataCampo(10, " ", AlinhametoValor.Esquerda)); // 022 Seu Número
			conteudo.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); // 023 Data de Vencimento
			// The amount is written in cents, so 150.75 becomes "0000000015075".
			conteudo.AppendFormat("{0:0000000000000}", (boleto.Valor * 100)); // 024 Valor do Título
			conteudo.Append(" ".FormataCampo(9, " ", AlinhametoValor.Esquerda)); // 025 Agencia Cobradora
			conteudo.Append("A"); // 026 Espécie do Título
			conteudo.Append("N"); // 027 Aceite
			conteudo.AppendFormat("{0:ddMMyy}", boleto.DataDocumento); // 028 Data de Emissão

			// 029-030 1ª e 2ª Instrução
			if (boleto.Protesto)
			{
				if (boleto.CodigoNegativacao > 0)
				{
					conteudo.Append("00");
					conteudo.Append("00");

				}
				else
				{
					conteudo.Append(boleto.CodigoProtesto.ToString().FormataCampo(2, "0", AlinhametoValor.Direita));
					conteudo.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);

				}
			}
			else
			{
				conteudo.Append("00");
				conteudo.Append("00");
			}

			// 031 Valor Multa por Atraso
			if (boleto.CodigoJurosMora == 1)
			{
				// The converted amount is kept local, so JurosMora on the slip stays a percentage
				// for later records of the same slip.
				var jurosMoraValor = ConversorHelper.Round(boleto.Valor * boleto.JurosMora / 100, 2);
				conteudo.AppendFormat("{0:0000000000000}", jurosMoraValor * 100);
			}
			else
			{
				conteudo.AppendFormat("{0:0000000000000}",boleto.JurosMora * 100);
			}

			conteudo.AppendFormat("{0:ddMMyy}", boleto.DataVencimento); // 032 Data Limite Desconto

			// Valor Ponto Desconto
			if (boleto.CodigoDesconto > 0)
			{
				// Codes 1 (value) and 2 (percentage) write their amount. Any other positive
				// code writes zeros, keeping the record length.
				switch (boleto.CodigoDesconto)
				{
					case 1: conteudo.AppendFormat("{0:0000000000000}", boleto.DescontoPontualidadeValor * 100); break;
					case 2: conteudo.AppendFormat("{0:0000000000000}", boleto.DescontoPontualidadePercentual * 100); break;
					default: conteudo.Append("0000000000000"); break;
				}
			}
			else
			{
				conteudo.Append("0000000000000");
			}

			// 033-034 3ª e 4ª Instrução
			if (boleto.Protesto)
			{
				if (boleto.CodigoNegativacao > 0)
				{
					conteudo.Append(boleto.CodigoNegativacao.ToString().FormataCampo(2, "0", AlinhametoValor.Direita));
					conteudo.AppendFormat("{0:00}", boleto.NumeroDiasProtesto);
                }
				else
				{
					conteudo.Append("00");
					conteudo.Append("00");
                }
			}
			else
			{
				conteudo.Append("00");
				conteudo.Append("00");
			}
			
			conteudo.Append("0".FormataCampo(9, "0", AlinhametoValor.Esquerda)); // 035 Valor do IOF
            if (abatimento)
                conteudo.AppendFormat("{0:0000000000000}", boleto.ValorAbatimento * 100); // 036 Valor Abatimento
            else
                conteudo.Append("0000000000000");
            // Up to 11 digits means a CPF and gives "10", otherwise "20". A null document compares
            // false here and also gives "20".
            conteudo.Append(boleto.Cli_CPFCNPJ?.Length <= 11 ? "10" : "20"); // 037 Tipo de Inscrição Sacado
			conteudo.Append(boleto.Cli_CPFCNPJ.FormataCampo(14, "0", AlinhametoValor.Direita)); // 038 Número de Inscrição Sacado
			conteudo.Append(boleto.Cli_NomeRazaoSocial.FormataCampo(40, " ", AlinhametoValor.Esquerda).ToUpper()); // 039 Nome Sacado
			conteudo.Append((boleto.Cli_Endereco + " " + boleto.Cli_Numero +	" " + boleto.Cli_Complemento).Trim().FormataCampo(40, " ", AlinhametoValor.Esquerda).ToUpper()); // 040 Endereço Completo
			conteudo.Append("00000"); // 041 Bairro
			conteudo.Append("000000"); // 042 Fone Cliente
			conteudo.Append(" "); // 043 Espaco
			conteudo.Append(boleto.Cli_CEP.SomenteNumeros().FormataCampo(8, "0", AlinhametoValor.Esquerda)); // 044 CEP
			conteudo.Append("00000"); // 045 Brancos

			// Without a guarantor, these 14 and 41 columns are blank-filled so the record keeps
			// its fixed width.
			if (string.IsNullOrWhiteSpace(boleto.Aval_CPFCNPJ)) conteudo.Append(" ".FormataCampo(14, " ", AlinhametoValor.Esquerda));
			else conteudo.Append(boleto.Aval_CPFCNPJ.FormataCampo(14, "0", AlinhametoValor.Direita)); // 046 CPF/CNPJ Sacador/Avalista
			
			if (string.IsNullOrWhiteSpace(boleto.Aval_NomeRazaoSocial)) conteudo.Append(" ".FormataCampo(41, " ", AlinhametoValor.Esquerda));
			else conteudo.Append(boleto.Aval_NomeRazaoSocial.FormataCampo(41, " ", AlinhametoValor.Esquerda)); // 047 Nome Sacador/Avalista

			conteudo.AppendFormat("{0:000000}", sequencial); // 048 Número Sequêncial

			return conteudo.ToString();
		}

		/// <summary>
		/// The guarantor record uses the slip's own numbers so the bank can link it to the detail
		/// record written just before it.
		/// </summary>
		string GerarRegistroSacadorAvalista(MV_Boleto boleto, ref int sequencial)
		{
			var conteudo = new StringBuilder();

			sequencial = sequencial + 1;

			conteudo.Append("6"); // 001 Código Registro
			conteudo.Append(boleto.NossoNumero.FormataCampo(15, " ", AlinhametoValor.Esquerda)); // 002 Nosso Número
			conteudo.Append(boleto.NumeroDocumento.FormataCampo(10, " ", AlinhametoValor.Esquerda)); // 003 Seu Número
			conteudo.Append("00000"); // 004 Bairro
			conteudo.Append(boleto.Aval_CPFCNPJ.FormataCampo(14, "0", AlinhametoValor.Direita)); // 005 CPF Sacador/Avalista
			conteudo.Append(boleto.Aval_NomeRazaoSocial.FormataCampo(41, " ", AlinhametoValor.Esquerda)); // 006 Nome Sacador/Avalista
			conteudo.Append(boleto.Aval_Endereco.FormataCampo(45, " ", AlinhametoValor.Esquerda).ToUpper()); // 007 Endereço Completo
			conteudo.Append(boleto.Aval_Cidade.FormataCampo(20, " ", AlinhametoValor.Esquerda).ToUpper()); // 008 Cidade
			conteudo.Append(boleto.Aval_CEP.SomenteNumeros().FormataCampo(8, "0", AlinhametoValor.Esquerda)); // 009 CEP
			conteudo.Append(boleto.Aval_Estado.FormataCampo(2, " ", AlinhametoValor.Esquerda)); // 010 Estado
			conteudo.Append(" ".FormataCampo(233, " ", AlinhametoValor.Esquerda)); // 011 Mensagem
			conteudo.AppendFormat("{0:000000}", sequencial); // 012 Número Sequêncial

			return conteudo.ToString();
		}

		/// <summary>
		/// The trailer widths also add up to 400: 1+1+3+5+384+6.
		/// </summary>
		string GerarTrailer(MV_Boleto boleto, ref int sequencial)
		{
			var conteudo = new StringBuilder();
			sequencial = sequencial + 1;

			conteudo.Append("9"); // 001 Identificação Registro
			conteudo.Append("1"); // 002 Código Remessa
			// The bank number is zero-padded to three digits, matching columns 077-079 of the
			// header.
			conteudo.AppendFormat("{0:000}", boleto.NumeroBanco); // 003 Código Banco
			conteudo.Append(boleto.CodigoCedente.FormataCampo(5, "0", AlinhametoValor.Direita)); // 004 Código Empresa
			conteudo.Append(" ".FormataCampo(384, " ", AlinhametoValor.Esquerda)); // 005 Brancos
			conteudo.AppendFormat("{0:000000}", sequencial); // 006 Seqüencial do Registro no Arquivo

			return conteudo.ToString();
		}


		#endregion
	}
}
