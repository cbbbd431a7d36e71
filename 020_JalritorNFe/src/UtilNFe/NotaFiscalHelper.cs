/*
 * Holds NF-e helpers that keep no state of their own and work only on their arguments.
 * GerarChaveCompleta appends a modulo-11 check digit to a 43-character access key.
 * RetornaDescricaoFormaPagamento turns a payment code into a display label. The two URL methods
 * map the emitter's IBGE state code and Ide_Ambiente to a fixed address, and both write a default
 * model into the NFe they receive. ForcarEmissaoContingencia rewrites the NFe's emission fields
 * into contingency, and TrataErroExcecao swaps two connection error texts for a fixed message.
 */
using Jalritor.NF_e.Entidade;
using Jalritor.Util;
using System;

namespace Jalritor.NF_e.UtilNFe
{
	public class NotaFiscalHelper
	{
		/// <summary>
		/// Returns an empty string, with digitoVerificador left at 0, for any key whose length is
		/// not exactly 43. Otherwise it returns the 44-character key with the digit appended and
		/// also hands the digit back through the out parameter.
		/// </summary>
		public static string GerarChaveCompleta(string chaveSemDV, out int digitoVerificador)
		{
			digitoVerificador = 0;

			// Only the length is checked here; a non-digit character makes Convert.ToInt16 throw a
			// FormatException inside the loop.
			if (chaveSemDV.Length != 43)
				return string.Empty;

			int peso = 0;
			int[] multiplicadores = { 2, 3, 4, 5, 6, 7, 8, 9 };

			int soma = 0;

			// Walks from the rightmost character leftward, weighting that character 2, the next 3,
			// and so on up to 9 at the eighth, after which the weights start again at 2.
			for (int i = chaveSemDV.Length - 1; i >= 0; --i)
			{
				int chaveini = Convert.ToInt16((chaveSemDV[i]).ToString());
				int vmult = multiplicadores[peso];

				int vmultiplicado = chaveini * vmult;

				peso++;

				// Wrapping peso back to 0 keeps the index inside the eight-entry table across all
				// 43 positions.
				if (peso == multiplicadores.Length)
					peso = 0;

				soma += vmultiplicado;
			}

			int resto = 0;

			// Remainders 0 and 1 both give digit 0, because 11 - 0 and 11 - 1 would not fit in one
			// digit. For example, a sum of 101 leaves 2, so the digit is 9, while a sum of 100
			// leaves 1 and gives 0.
			int num = soma % 11;

			if (num == 0 || num == 1)
				resto = 0;
			else
				resto = 11 - num;

			digitoVerificador = resto;
			return $"{chaveSemDV}{resto}";
		}

        /// <summary>
        /// Retorna a descrição da Forma de Pagamento a partir do número
        /// </summary>
        /// <param name="forma">Forma de Pagamento seguindo padrão SEFAZ</param>
        /// <param name="DataVencimento">Data de Vencimento</param>
        /// <returns>string</returns>
        public static string RetornaDescricaoFormaPagamento(int forma, DateTime DataVencimento)
		{
			string formaPagamento = string.Empty;

			// Code 2 and codes 5 and 15 append the due date; the other codes ignore
			// DataVencimento. The '/' in the format is the current culture's date separator, so
			// the text can differ between cultures.
			switch (forma)
			{
				case 1:
					formaPagamento = "Dinheiro";
					break;

				case 2:
					formaPagamento = string.Format("Cheque {0}", DataVencimento.ToString("dd/MM/yyyy"));
					break;

				// Codes 3 and 4 fall through to the same label.
				case 3:
				case 4:
					formaPagamento = "Cartão";
					break;

				case 5:
                case 15:
					formaPagamento = string.Format("A Prazo {0}", DataVencimento.ToString("dd/MM/yyyy"));
					break;

				case 6:
					formaPagamento = "Crédito/Adiantamento";
					break;

                case 12:
                    formaPagamento = "Vale-presente";
                    break;

                case 17:
					formaPagamento = "PIX";
					break;

				// Every unlisted code, including 0 and negatives, gets Outros.
				default:
					formaPagamento = "Outros";
					break;
			}

			return formaPagamento;
		}

		/// <summary>
		/// Método que retorna o padrão da URL do QR Code por estado
		/// 
		/// Versão 3
		/// </summary>
		public string RetornaURLQrCode(NFe nfe)
		{
			// A missing model is filled with 65 on the caller's own object, a side effect the
			// caller will see; the switch below does not read this field.
			if (nfe.Ide_ModeloDocumento == null)
				nfe.Ide_ModeloDocumento = "65";

			var url = string.Empty;
			// The integer state code is cast to the enum without a range check, and a code
			// matching no case leaves url empty. Within each case, Ide_Ambiente 1 picks the first
			// address and any other value picks the second; several states use the same address
			// for both.
			switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
			{
				case Tipo_Cod_Estados_IBGE.AC:
					url = nfe.Ide_Ambiente == 1 ? "http://www.sefaznet.ac.gov.br/nfce/qrcode" : "http://www.hml.sefaznet.ac.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.AL:
					url = nfe.Ide_Ambiente == 1 ? "http://nfce.sefaz.al.gov.br/QRCode/consultarNFCe.jsp" : "http://nfce.sefaz.al.gov.br/QRCode/consultarNFCe.jsp";
					break;
				case Tipo_Cod_Estados_IBGE.AP:
					url = nfe.Ide_Ambiente == 1 ? "https://www.sefaz.ap.gov.br/nfce/nfcep.php" : "https://www.sefaz.ap.gov.br/nfcehml/nfce.php";
					break;
				case Tipo_Cod_Estados_IBGE.AM:
					url = nfe.Ide_Ambiente == 1 ? "https://sistemas.sefaz.am.gov.br/nfceweb/consultarNFCe.jsp" : "https://sistemas.sefaz.am.gov.br/nfceweb-hom/consultarNFCe.jsp";
					break;
				case Tipo_Cod_Estados_IBGE.BA:
					url = nfe.Ide_Ambiente == 1 ? "http://nfe.sefaz.ba.gov.br/servicos/nfce/qrcode.aspx" : "http://nfe.sefaz.ba.gov.br/servicos/nfce/qrcode.aspx";
					break;
				case Tipo_Cod_Estados_IBGE.CE:
					url = nfe.Ide_Ambiente == 1 ? "" : "http://nfceh.sefaz.ce.gov.br/pages/ShowNFCe.html";
					break;
				case Tipo_Cod_Estados_IBGE.DF:
					url = nfe.Ide_Ambiente == 1 ? "http://www.fazenda.df.gov.br/nfce/qrcode" : "http://www.fazenda.df.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.ES:
					url = nfe.Ide_Ambiente == 1 ? "http://app.sefaz.es.gov.br/ConsultaNFCe/" : "http://homologacao.sefaz.es.gov.br/ConsultaNFCe/";
					break;
				case Tipo_Cod_Estados_IBGE.GO:
					url = nfe.Ide_Ambiente == 1 ? "http://nfe.sefaz.go.gov.br/nfeweb/sites/nfce/danfeNFCe" : "http://homolog.sefaz.go.gov.br/nfeweb/sites/nfce/danfeNFCe";
					break;
				case Tipo_Cod_Estados_IBGE.MA:
					url = nfe.Ide_Ambiente == 1 ? "nfce.sefaz.ma.gov.br/portal/consultarNFCe.jsp" : "http://homologacao.sefaz.ma.gov.br/portal/consultarNFCe.jsp";
					break;
				case Tipo_Cod_Estados_IBGE.MT:
					url = nfe.Ide_Ambiente == 1 ? "http://www.sefaz.mt.gov.br/nfce/consultanfce" : "http://homologacao.sefaz.mt.gov.br/nfce/consultanfce";
					break;
				case Tipo_Cod_Estados_IBGE.MS:
					url = nfe.Ide_Ambiente == 1 ? "http://www.dfe.ms.gov.br/nfce/qrcode" : "http://www.dfe.ms.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.MG:
					url = nfe.Ide_Ambiente == 1 ? "https://portalsped.fazenda.mg.gov.br/portalnfce/sistema/qrcode.xhtml" : "https://portalsped.fazenda.mg.gov.br/portalnfce/sistema/qrcode.xhtml";
					break;
				case Tipo_Cod_Estados_IBGE.PA:
					url = nfe.Ide_Ambiente == 1 ? "https://appnfc.sefa.pa.gov.br/portal/view/consultas/nfce/nfceForm.seam" : "https://appnfc.sefa.pa.gov.br/portal-homologacao/view/consultas/nfce/nfceForm.seam";
					break;
				case Tipo_Cod_Estados_IBGE.PB:
					url = nfe.Ide_Ambiente == 1 ? "http://www.receita.pb.gov.br/nfce" : "http://www.receita.pb.gov.br/nfcehom";
					break;
				case Tipo_Cod_Estados_IBGE.PR:
					url = nfe.Ide_Ambiente == 1 ? "http://www.fazenda.pr.gov.br/nfce/qrcode" : "http://www.fazenda.pr.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.PE:
					url = nfe.Ide_Ambiente == 1 ? "http://nfce.sefaz.pe.gov.br/nfce/consulta" : "http://nfcehomolog.sefaz.pe.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.PI:
					url = nfe.Ide_Ambiente == 1 ? "http://www.sefaz.pi.gov.br/nfce/qrcode" : "http://www.sefaz.pi.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.RJ:
					url = nfe.Ide_Ambiente == 1 ? "http://www4.fazenda.rj.gov.br/consultaNFCe/QRCode" : "http://www4.fazenda.rj.gov.br/consultaNFCe/QRCode";
					break;
				case Tipo_Cod_Estados_IBGE.RN:
					url = nfe.Ide_Ambiente == 1 ? "http://nfce.set.rn.gov.br/consultarNFCe.aspx" : "http://hom.nfce.set.rn.gov.br/consultarNFCe.aspx";
					break;
				case Tipo_Cod_Estados_IBGE.RS:
					url = nfe.Ide_Ambiente == 1 ? "https://www.sefaz.rs.gov.br/NFCE/NFCE-COM.aspx" : "https://www.sefaz.rs.gov.br/NFCE/NFCE-COM.aspx";
					break;
				case Tipo_Cod_Estados_IBGE.RO:
					url = nfe.Ide_Ambiente == 1 ? "http://www.nfce.sefin.ro.gov.br/consultanfce/consulta.jsp" : "http://www.nfce.sefin.ro.gov.br/consultanfce/consulta.jsp";
					break;
				case Tipo_Cod_Estados_IBGE.RR:
					url = nfe.Ide_Ambiente == 1 ? "https://www.sefaz.rr.gov.br/nfce/servlet/qrcode" : "http://200.174.88.103:8080/nfce/servlet/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.SP:
					url = nfe.Ide_Ambiente == 1 ? "https://www.nfce.fazenda.sp.gov.br/qrcode" : "https://www.homologacao.nfce.fazenda.sp.gov.br/NFCeConsultaPublica/Paginas/ConsultaQRCode.aspx";
					break;
				case Tipo_Cod_Estados_IBGE.SE:
					url = nfe.Ide_Ambiente == 1 ? "http://www.nfce.se.gov.br/nfce/qrcode" : "http://www.hom.nfe.se.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.TO:
					url = nfe.Ide_Ambiente == 1 ? "http://www.sefaz.to.gov.br/nfce/qrcode" : "http://homologacao.sefaz.to.gov.br/nfce/qrcode";
					break;
				case Tipo_Cod_Estados_IBGE.SC:
					url = nfe.Ide_Ambiente == 1 ? "https://sat.sef.sc.gov.br/nfce/consulta" : "https://hom.sat.sef.sc.gov.br/nfce/consulta";
					break;
			}
			return url;
		}

		/// <summary>
		/// Método que retorna o padrão da URL de Consulta do QR Code por estado
		/// 
		/// Versão 3
		/// </summary>
		public string RetornaURLConsultaQrCode(NFe nfe)
		{
			// Same default as in RetornaURLQrCode, also written into the caller's NFe and not read
			// by the switch.
			if (nfe.Ide_ModeloDocumento == null)
				nfe.Ide_ModeloDocumento = "65";

			var url = string.Empty;
			// Here only BA, MT, MG, PB, SC, SE, SP and TO vary by Ide_Ambiente. The other states
			// return one address for every environment, and an unmatched state code returns an
			// empty string.
			switch ((Tipo_Cod_Estados_IBGE)nfe.Ide_CodUFEmitente)
			{
				case Tipo_Cod_Estados_IBGE.AC:
					url = "www.sefaznet.ac.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.AL:
					url = "www.sefaz.al.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.AP:
					url = "www.sefaz.ap.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.AM:
					url = "www.sefaz.am.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.BA:
					url = nfe.Ide_Ambiente == 1 ? "www.sefaz.ba.gov.br/nfce/consulta" : "http://hinternet.sefaz.ba.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.CE:
					url = "www.sefaz.ce.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.DF:
					url = "www.fazenda.df.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.ES:
					url = "www.sefaz.es.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.GO:
					url = "www.sefaz.go.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.MA:
					url = "www.sefaz.ma.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.MT:
					url = nfe.Ide_Ambiente == 1 ? "http://www.sefaz.mt.gov.br/nfce/consultanfce" : "http://homologacao.sefaz.mt.gov.br/nfce/consultanfce";
					break;
				case Tipo_Cod_Estados_IBGE.MS:
					url = "www.dfe.ms.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.MG:
					url = nfe.Ide_Ambiente == 1 ? "http://nfce.fazenda.mg.gov.br/portalnfce" : "http://hnfce.fazenda.mg.gov.br/portalnfce";
					break;
				case Tipo_Cod_Estados_IBGE.PA:
					url = "www.sefa.pa.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.PB:
					url = nfe.Ide_Ambiente == 1 ? "www.receita.pb.gov.br/nfce/consulta" : "www.receita.pb.gov.br/nfcehom";
					break;
				case Tipo_Cod_Estados_IBGE.PR:
					url = "http://www.fazenda.pr.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.PE:
					url = "nfce.sefaz.pe.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.PI:
					url = "www.sefaz.pi.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.RJ:
					url = "www.fazenda.rj.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.RN:
					url = "www.set.rn.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.RS:
					url = "www.sefaz.rs.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.RO:
					url = "www.sefin.ro.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.RR:
					url = "www.sefaz.rr.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.SC:
					url = nfe.Ide_Ambiente == 1 ? "https://sat.sef.sc.gov.br/nfce/consulta" : "https://hom.sat.sef.sc.gov.br/nfce/consulta ";
					break;
				case Tipo_Cod_Estados_IBGE.SE:
					url = nfe.Ide_Ambiente == 1 ? "http://www.nfce.se.gov.br/nfce/consulta" : "http://www.hom.nfe.se.gov.br/nfce/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.SP:
					url = nfe.Ide_Ambiente == 1 ? "https://www.nfce.fazenda.sp.gov.br/consulta" : "https://www.homologacao.nfce.fazenda.sp.gov.br/consulta";
					break;
				case Tipo_Cod_Estados_IBGE.TO:
					url = nfe.Ide_Ambiente == 1 ? "www.sefaz.to.gov.br/nfce/consulta" : "http://homologacao.sefaz.to.gov.br/nfce/consulta.jsf";
					break;
			}
			return url;
		}

		/// <summary>
		/// Acts only when TipoEmissaoContingenciaNFCe is 1 and the emitter state is not SP;
		/// otherwise the NFe is left untouched.
		/// </summary>
		public void ForcarEmissaoContingencia(NFe nfe)
		{
			if (nfe.TipoEmissaoContingenciaNFCe == 1)
			{
				// Equals is an ordinal, case-sensitive comparison, so only the exact string SP is
				// excluded. A null Emit_SiglaUF throws NullReferenceException here.
				if (!nfe.Emit_SiglaUF.Equals("SP"))
				{
					// Emission type 9 and situation 4 are set together with the contingency entry
					// time and a fixed justification, so these fields always change as a group.
					nfe.Ide_TipoEmissao = 9;
					nfe.Situacao = 4;
					// DateTime.Now records the local machine time, not UTC.
					nfe.Ide_DataHoraEntradaContig = DateTime.Now;
					nfe.Ide_JustificativaContig = "Falha de comunicacao com o servidor da SEFAZ";
					// The message is built from nfe.Motivo as it stands; a null Motivo
					// concatenates as empty text.
					nfe.MotivoRejeicao = "NFC-e emitida em contingência. Motivo: " + nfe.Motivo;
				}
			}
		}

		public string TrataErroExcecao(string erro)
		{
			// Stripping accents and lowercasing lets the two accent-free, lowercase phrases below
			// match the message's accented, mixed-case wording.
			var errorPadrao = Evvavex.Util.TextoHelper.RetirarAcentos(erro).ToLower();

			// On a match, the fixed Portuguese message replaces the error entirely. Otherwise the
			// original erro is returned, not the normalized copy.
			if (errorPadrao.Contains("impossivel conectar-se ao servidor remoto") || errorPadrao.Contains("o nome remoto nao pode ser resolvido"))
			{
				errorPadrao = "pois ocorreu uma falha na comunicação com os servidores da sefaz";

				return errorPadrao;
			}

			return erro;
		}
	}
}
