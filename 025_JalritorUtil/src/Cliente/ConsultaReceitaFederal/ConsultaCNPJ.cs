/*
 * Looks up a company by CNPJ on the Receita Federal web service and turns the HTML page it returns
 * into a DadosReceitaFederal object. A caller first calls GetCaptcha, which loads the request page
 * and the captcha image through cookieContainer and returns the image as a data URI for a person
 * to read. The typed text and that same container then go to Consulta. Consulta posts the form,
 * checks the page for known error texts and hands it to FormatarRetorno, which asks
 * RecuperaColunaValor for each Coluna value. RecuperaColunaValor cuts each field out with the
 * StringEntreString and StringSaltaString helpers, by finding HTML comment markers, then table
 * rows, then bold tags.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;


namespace Jalritor.Util.Cliente.ConsultaReceitaFederal
{
	public class ConsultaCNPJ
	{
		/// <summary>
		/// Base address; the three relative paths below are appended to it for the request page,
		/// the form target and the captcha image.
		/// </summary>
		private string UrlBase = "https://servicos.receita.fazenda.gov.br/Servicos/cnpjreva/";
		private string UrlGet = "Cnpjreva_solicitacao_CS.asp";
		private string UrlPost = "Valida.asp";
		private string UrlImagemCaptcha = "captcha/gerarCaptcha.asp";

		/// <summary>
		/// Public, and replaced by Consulta's argument, so the cookies gathered while fetching the
		/// captcha only reach the lookup if the caller passes this same container back.
		/// </summary>
		public CookieContainer cookieContainer = new CookieContainer();

		public event GetCaptchaCompleteEventHandler GetCaptchaComplete;
		public delegate void GetCaptchaCompleteEventHandler();

		public event GetCaptchaFailedEventHandler GetCaptchaFailed;
		public delegate void GetCaptchaFailedEventHandler();

		/// <summary>
		/// Posts the lookup form and returns the parsed data. It throws InvalidOperationException
		/// when the page reports a mistyped CNPJ or a captcha that doesn't match, and otherwise
		/// lets the network calls and FormatarRetorno throw as they do.
		/// </summary>
		public DadosReceitaFederal Consulta(string cnpj, string captcha, CookieContainer cc)
		{
			cookieContainer = cc;
			HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(UrlBase + UrlPost);
			httpWebRequest.ProtocolVersion = HttpVersion.Version10;
			httpWebRequest.CookieContainer = cookieContainer;
			httpWebRequest.Method = "POST";

			string postData = "origem=comprovante&";
			// Only digits are kept, so "12.345.678/0001-90" is sent as "12345678000190"; the
			// captcha text on the next line goes in unchanged.
			postData = postData + "cnpj=" + new Regex(@"[^\d]").Replace(cnpj, string.Empty) + "&";
			postData = postData + "txtTexto_captcha_serpro_gov_br=" + captcha + "&";
			postData += "submit1=Consultar&";
			postData += "search_type=cnpj";

			byte[] bytes = Encoding.UTF8.GetBytes(postData);
			httpWebRequest.ContentType = "application/x-www-form-urlencoded";
			// ContentLength is the UTF-8 byte count of the body, and it is set before the body is
			// written through GetRequestStream.
			httpWebRequest.ContentLength = bytes.Length;
			Stream dataStream = httpWebRequest.GetRequestStream();
			dataStream.Write(bytes, 0, bytes.Length);
			dataStream.Close();
			WebResponse webResponse = httpWebRequest.GetResponse();
			// The page is decoded as ISO-8859-1, and the accented marker comments searched later
			// are compared against this decoded text.
			StreamReader stm = new StreamReader(webResponse.GetResponseStream(), Encoding.GetEncoding("ISO-8859-1"));
			string dadosSite = stm.ReadToEnd();
			// Both checks run on the raw page before any parsing; a page with neither text goes on
			// to FormatarRetorno.
			if (dadosSite.Contains("Verifique se o mesmo foi digitado corretamente"))
			{
				throw new System.InvalidOperationException("O número do CNPJ não foi digitado corretamente");
			}
			else if (dadosSite.Contains("Erro na Consulta"))
			{
				throw new System.InvalidOperationException("Os caracteres digitados não correspondem com a imagem");
			}

			return FormatarRetorno(dadosSite);
		}
		/// <summary>
		/// Both downloads use clients built on cookieContainer. The request page's text is
		/// discarded and only the image bytes are kept, returned as a JPEG data URI that can be
		/// used directly as an image source.
		/// </summary>
		public string GetCaptcha()
		{
			string resultWeb = new CookieAwareWebClient(cookieContainer).DownloadString(new Uri(UrlBase + UrlGet));

			byte[] img = new CookieAwareWebClient(cookieContainer).DownloadData(new Uri(UrlBase + UrlImagemCaptcha));

			if (img != null)
			{
				return "data:image/jpeg;base64," + Convert.ToBase64String(img);
			}
			else
			{
				throw new Exception("Não foi possível recuperar a imagem de validação do site da Receita Federal");
			}


		}

		/// <summary>
		/// Walks every Coluna value and copies the matching field by its enum name. Each
		/// RecuperaColunaValor call rescans the whole page, and a Coluna value with no case below
		/// sets no property.
		/// </summary>
		private DadosReceitaFederal FormatarRetorno(string dados)
		{
			string Exibir = "";
			DadosReceitaFederal dadosRet = new DadosReceitaFederal();
			foreach (Coluna col in Enum.GetValues(typeof(Coluna)))
			{
				Exibir = Exibir + Enum.GetName(typeof(Coluna), col) + ": " + RecuperaColunaValor(dados, col) + Environment.NewLine; ;
				switch (Enum.GetName(typeof(Coluna), col))
				{
					case "RazaoSocial":
						dadosRet.RazaoSocial = RecuperaColunaValor(dados, col);
						break;
					case "NomeFantasia":
						// A name of eight asterisks is skipped, so NomeFantasia keeps its default
						// value.
						if (RecuperaColunaValor(dados, col) != "********")
							dadosRet.NomeFantasia = RecuperaColunaValor(dados, col);
						break;
					case "ContatoTelefone":
						dadosRet.ContatoTelefone = RecuperaColunaValor(dados, col);
						break;
					case "ContatoEmail":
						dadosRet.ContatoEmail = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoLogradouro":
						dadosRet.EnderecoLogradouro = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoNumero":
						dadosRet.EnderecoNumero = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoComplemento":
						dadosRet.EnderecoComplemento = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoBairro":
						dadosRet.EnderecoBairro = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoCEP":
						dadosRet.EnderecoCEP = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoCidade":
						dadosRet.EnderecoCidade = RecuperaColunaValor(dados, col);
						break;
					case "EnderecoEstado":
						dadosRet.EnderecoEstado = RecuperaColunaValor(dados, col);
						break;
					case "NumeroDaInscricao":
						dadosRet.NumeroDaInscricao = RecuperaColunaValor(dados, col);
						break;
					case "MatrizFilial":
						dadosRet.MatrizFilial = RecuperaColunaValor(dados, col);
						break;
					case "NaturezaJuridica":
						dadosRet.NaturezaJuridica = RecuperaColunaValor(dados, col);
						break;
					case "SituacaoCadastral":
						dadosRet.SituacaoCadastral = RecuperaColunaValor(dados, col);
						break;
					case "DataSituacaoCadastral":
						dadosRet.DataSituacaoCadastral = RecuperaColunaValor(dados, col);
						break;
					case "MotivoSituacaoCadastral":
						dadosRet.MotivoSituacaoCadastral = RecuperaColunaValor(dados, col);
						break;
					case "AtividadeEconomicaPrimaria":
						// Only the first six characters are kept; a value shorter than six makes
						// Substring throw ArgumentOutOfRangeException.
						dadosRet.AtividadeEconomicaPrimaria = RecuperaColunaValor(dados, col).Substring(0, 6);
						break;
					case "AtividadeEconomicaSecundaria":
						dadosRet.AtividadeEconomicaSecundaria = RecuperaColunaValor(dados, col).Substring(0, 6);
						// "Não in" is the six-character cut of a text starting with those words,
						// and it is turned into an empty string.
						if (dadosRet.AtividadeEconomicaSecundaria == "Não in")
							dadosRet.AtividadeEconomicaSecundaria = "";
						break;
				}
			}
			return dadosRet;
		}
		/// <summary>
		/// Despite its name, pattern is the full page. Each case narrows it in steps: the text
		/// between the field's start and end comment markers, then the first table row, then the
		/// first bold text. StringSaltaString steps drop earlier bold cells to reach a later one in
		/// the same row. Any exception inside is replaced by one generic Exception.
		/// </summary>
		private string RecuperaColunaValor(string pattern, Coluna col)
		{
			try
			{
				// These literals are a backslash followed by a letter, two characters each, not
				// line breaks; real newlines and tabs stay in and only the final Trim removes them
				// at the ends.
				string texto = pattern.Replace("\\n", "").Replace("\\t", "").Replace("\\r", "");
				switch (col)
				{
					case Coluna.RazaoSocial:
						texto = StringEntreString(texto, "<!-- Início Linha NOME EMPRESARIAL -->", "<!-- Fim Linha NOME EMPRESARIAL -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.NomeFantasia:
						texto = StringEntreString(texto, "<!-- Início Linha ESTABELECIMENTO -->", "<!-- Fim Linha ESTABELECIMENTO -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.NaturezaJuridica:
						texto = StringEntreString(texto, "<!-- Início Linha NATUREZA JURÍDICA -->", "<!-- Fim Linha NATUREZA JURÍDICA -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.AtividadeEconomicaPrimaria:
						texto = StringEntreString(texto, "<!-- Início Linha ATIVIDADE ECONOMICA -->", "<!-- Fim Linha ATIVIDADE ECONOMICA -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.AtividadeEconomicaSecundaria:
						texto = StringEntreString(texto, "<!-- Início Linha ATIVIDADE ECONOMICA SECUNDARIA-->", "<!-- Fim Linha ATIVIDADE ECONOMICA SECUNDARIA -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.NumeroDaInscricao:
						texto = StringEntreString(texto, "<!-- Início Linha NÚMERO DE INSCRIÇÃO -->", "<!-- Fim Linha NÚMERO DE INSCRIÇÃO -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.MatrizFilial:
						// Same row as NumeroDaInscricao; skipping past the first </b> makes the
						// next bold text the second one in the row.
						texto = StringEntreString(texto, "<!-- Início Linha NÚMERO DE INSCRIÇÃO -->", "<!-- Fim Linha NÚMERO DE INSCRIÇÃO -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoLogradouro:
						texto = StringEntreString(texto, "<!-- Início Linha LOGRADOURO -->", "<!-- Fim Linha LOGRADOURO -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoNumero:
						texto = StringEntreString(texto, "<!-- Início Linha LOGRADOURO -->", "<!-- Fim Linha LOGRADOURO -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");

						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoComplemento:
						texto = StringEntreString(texto, "<!-- Início Linha LOGRADOURO -->", "<!-- Fim Linha LOGRADOURO -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");

						// Two skips reach the third bold text of the address row.
						texto = StringSaltaString(texto, "</b>");
						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoCEP:
						texto = StringEntreString(texto, "<!-- Início Linha CEP -->", "<!-- Fim Linha CEP -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoBairro:
						texto = StringEntreString(texto, "<!-- Início Linha CEP -->", "<!-- Fim Linha CEP -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");

						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoCidade:
						texto = StringEntreString(texto, "<!-- Início Linha CEP -->", "<!-- Fim Linha CEP -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");

						texto = StringSaltaString(texto, "</b>");
						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.EnderecoEstado:
						texto = StringEntreString(texto, "<!-- Início Linha CEP -->", "<!-- Fim Linha CEP -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");

						// Three skips reach the fourth bold text of the CEP row, after the ones
						// read for EnderecoCEP, EnderecoBairro and EnderecoCidade.
						texto = StringSaltaString(texto, "</b>");
						texto = StringSaltaString(texto, "</b>");
						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();

					case Coluna.ContatoEmail:
						texto = StringEntreString(texto, "<!-- Início de Linha de Contato -->", "<!-- Fim de Linha de Contato -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.ContatoTelefone:
						texto = StringEntreString(texto, "<!-- Início de Linha de Contato -->", "<!-- Fim de Linha de Contato -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");

						// The telephone is read differently: after the first bold cell and two
						// </font> closings, the value runs from the next <b> up to </font>, not
						// </b>.
						texto = StringSaltaString(texto, "</b>");
						texto = StringSaltaString(texto, "</font>");
						texto = StringSaltaString(texto, "</font>");
						texto = StringEntreString(texto, "<b>", "</font>");
						return texto.Trim();
					case Coluna.SituacaoCadastral:
						// The end marker is written without accents, unlike the start marker; each
						// must match the page text exactly as written.
						texto = StringEntreString(texto, "<!-- Início Linha SITUAÇÃO CADASTRAL -->", "<!-- Fim Linha SITUACAO CADASTRAL -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.DataSituacaoCadastral:
						texto = StringEntreString(texto, "<!-- Início Linha SITUAÇÃO CADASTRAL -->", "<!-- Fim Linha SITUACAO CADASTRAL -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringSaltaString(texto, "</b>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					case Coluna.MotivoSituacaoCadastral:
						texto = StringEntreString(texto, "<!-- Início Linha MOTIVO DE SITUAÇÃO CADASTRAL -->", "<!-- Fim Linha MOTIVO DE SITUAÇÃO CADASTRAL -->");
						texto = StringEntreString(texto, "<tr>", "</tr>");
						texto = StringEntreString(texto, "<b>", "</b>");
						return texto.Trim();
					// A value with no case returns the whole stripped page.
					default:
						return texto;
				}
			}
			catch(Exception e)
			{
				// The original exception is dropped; callers only get this message, whatever step
				// failed.
				throw new Exception("Devido à modificações no site da Receita Federal, não foi possivel pesquisar os dados desta empresa");
			}
		}
		
		/// <summary>
		/// Returns the text between the first StrInicio and the first StrFinal in Str. For
		/// "x&lt;b&gt;AB&lt;/b&gt;" with "&lt;b&gt;" and "&lt;/b&gt;": intIni = 1+3 = 4, intFim =
		/// 6+4 = 10, count = 10-4-4 = 2, giving "AB". Both searches start at the beginning of Str,
		/// so a missing StrFinal, or one found before StrInicio, gives an empty string.
		/// </summary>
		private string StringEntreString(string Str, string StrInicio, string StrFinal)
		{
			int intIni = Str.IndexOf(StrInicio);
			int intFim = Str.IndexOf(StrFinal);
			int count = 0;
			if (intIni > 0)
				intIni += StrInicio.Length;
			if (intFim > 0)
				intFim += StrFinal.Length;
			count = intFim - intIni - StrFinal.Length;
			if ((intFim > intIni & count > 0))
				return Str.Substring(intIni, count);
			else
				return string.Empty;
		}
		/// <summary>
		/// Drops everything up to and including the first StrInicio. For
		/// "&lt;b&gt;A&lt;/b&gt;&lt;b&gt;B&lt;/b&gt;" with "&lt;/b&gt;", index 4 becomes 8 and
		/// "&lt;b&gt;B&lt;/b&gt;" remains. When StrInicio is absent, the text comes back unchanged.
		/// </summary>
		private string StringSaltaString(string Str, string StrInicio)
		{
			int intIni = Str.IndexOf(StrInicio);

			if (intIni > 0)
			{
				intIni += StrInicio.Length;
				return Str.Substring(intIni);
			}
			else
			{
				return Str;
			}
		}
		/// <summary>
		/// Upper-cases the first character and lower-cases the rest, so "rIO" becomes "Rio"; an
		/// empty string stays empty.
		/// </summary>
		private string StringPrimeiraLetraMaiuscula(string Str)
		{
			string texto = string.Empty;
			if (Str.Length > 0)
			{
				texto += Str.Substring(0, 1).ToUpper();
				texto += Str.Substring(1, Str.Length - 1).ToLower();
			}

			return texto;
		}
	}

}
