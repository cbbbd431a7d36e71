/*
 * Builds the printable extract for a cancelled CF-e and renders it as a PDF. The constructor
 * stores the CF-e and the cancellation reply. RetornaBytes gets a ReportViewer from
 * GerarExtratoCancelamento, which first fills listCfe with a single view-model row and then binds
 * that row to the embedded RDLC definition. The row holds formatted issuer and consumer data,
 * barcodes of both access keys, two QR images and the company logo as JPEG bytes.
 */
using iTextSharp.text.pdf;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using Jalritor.SAT.Entidades;
using Jalritor.SAT.Extrato;
using Jalritor.SAT.Extrato.ModelView;
using Jalritor.SAT.ImpressaoCfe;
using Jalritor.SAT.XML;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Evvavex.Util;

namespace Jalritor.SAT
{
    public class ExtratoCancelamentoCfe
    {
        public NFe CFe { get; set; }
        public RetornoCancelamento RetornoCancelamento { get; set; }
	    /// <summary>
	    /// Data source for the report; it is rebuilt on every render and always holds exactly one
	    /// row.
	    /// </summary>
	    private List<MV_ExtratoCancelamentoCfe> listCfe;

	    public ExtratoCancelamentoCfe(NFe cfe, RetornoCancelamento RetornoCancelamento)
		{
			this.CFe = cfe;
			this.RetornoCancelamento = RetornoCancelamento;

		}

		public byte[] RetornaBytes()
		{
			var Report = GerarExtratoCancelamento();

			string mimeType = String.Empty;
			string encoding = String.Empty;
			string extension = string.Empty;
			Microsoft.Reporting.WebForms.Warning[] warnings = null;
			string[] streamIds = null;

			// The display name is the access key plus today's date, for example the key followed
			// by "_05/03/2024".
			Report.LocalReport.DisplayName = CFe.Ide_ChaveAcessoNFe + "_" + DateTime.Now.ToString("dd/MM/yyyy");

			// Only the page height (A4, 29.7cm) and the left margin are overridden; every other
			// PDF setting keeps the renderer's default.
			string deviceInfo =
				"<DeviceInfo>" +
				"<PageHeight>29.7cm</PageHeight>" +
				" <MarginLeft>0.2cm</MarginLeft>" +
				"</DeviceInfo>";

			byte[] pdfBytes = Report.LocalReport.Render(
				 "PDF", deviceInfo, out mimeType, out encoding,
			   out extension,
			   out streamIds, out warnings);

			return pdfBytes;
		}

		public Microsoft.Reporting.WebForms.ReportViewer GerarExtratoCancelamento()
		{
			Microsoft.Reporting.WebForms.ReportViewer reportViewer = Gerar_ReportViewer();

			return reportViewer;
		}

        private Microsoft.Reporting.WebForms.ReportViewer Gerar_ReportViewer()
        {
            // Must run before the data source is added, because it creates the listCfe instance
            // that the report binds to.
            CarregarDadosExtratoCfe();

            Microsoft.Reporting.WebForms.ReportViewer rv = new Microsoft.Reporting.WebForms.ReportViewer();
            rv.Visible = true;

            //Caminho do arquivo RDLC (Cupom Fiscal)
            Stream st = new System.IO.MemoryStream(Rec_Extrato.ExtratoCancelamentoCfe);
            rv.LocalReport.LoadReportDefinition(st);


            // The name "dts_cancelamento" must match the dataset declared in the embedded report
            // definition, otherwise the report has no data.
            rv.LocalReport.DataSources.Clear();
            //Configurando a origem dos dados do relatório
            rv.LocalReport.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_cancelamento", listCfe));
            //Atualizando o relatório
            rv.LocalReport.Refresh();

            return rv;
        }

        private void CarregarDadosExtratoCfe()
        {
			listCfe = new List<MV_ExtratoCancelamentoCfe>();
            MV_ExtratoCancelamentoCfe mV_ExtratoCancelamentoCfe = CarregarDadosCancelamentoCFe(CFe, RetornoCancelamento);
			listCfe.Add(mV_ExtratoCancelamentoCfe);
		}

        
		private MV_ExtratoCancelamentoCfe CarregarDadosCancelamentoCFe(NFe cfe, RetornoCancelamento retornoCancelamento)
        {
			MV_ExtratoCancelamentoCfe cupom = new MV_ExtratoCancelamentoCfe();
			cupom.ImagemCodigoBarrasChaveCancelado = GerarCodigoBarras(cfe.Ide_ChaveAcessoNFe);
			cupom.ImagemCodigoBarrasChaveCancelamento = GerarCodigoBarras(retornoCancelamento.ChaveConsulta);

			// Inserts a space before every 4-character group counted from the right, except at the
			// start, for example "12345678" becomes "1234 5678" and a 44-digit key becomes 11
			// groups.
			cupom.ChaveAcessoCancelamento = Regex.Replace(TextoHelper.SomenteNumeros(cfe.Ide_ChaveAcessoNFe), @"(?!^).{4}", " $0", RegexOptions.RightToLeft);
			cupom.SiteConsulta = new NotaFiscalHelper().RetornaURLConsultaQrCode(cfe);
			cupom.CnpjEmi = FormatHelper.CNPJ(cfe.Emit_CNPJ);
			cupom.IeEmi = cfe.Emit_InscricaoEstadual;
			cupom.ImEmi = cfe.Emit_InscricaoMunicipal;
			cupom.DataHoraEmissao = cfe.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss");
			
			cfe.Ide_NumeroCFe = cfe.Ide_NumeroCFe;
			cfe.Ide_SerieSat = cfe.Ide_SerieSat;

			// In environment 2 the CF-e number is overwritten with 0 on the passed object, so the
			// extract prints "000000".
			if (cfe.Ide_Ambiente == 2)
			{
				cfe.Ide_NumeroCFe = 0;				
			}

			// The number is padded to six digits, for example 42 becomes "000042".
			cupom.NumeroCfe = cfe.Ide_NumeroCFe.ToString().PadLeft(6, '0');
			cupom.NumeroSerieSat = cfe.Ide_SerieSat;

            string cnpjCpfcons = string.Empty;
			// If either document equals its all-zero form, the consumer field stays empty.
			// Otherwise the CPF takes precedence over the CNPJ.
			if (!cfe.Dest_CPF.Equals("00000000000") && !cfe.Dest_CNPJ.Equals("00000000000000"))
			{
				if (!string.IsNullOrEmpty(cfe.Dest_CPF))
					cnpjCpfcons = string.Format("{0}", FormatHelper.CPF(cfe.Dest_CPF));
				else if (!string.IsNullOrEmpty(cfe.Dest_CNPJ))
					cnpjCpfcons = string.Format("{0}", FormatHelper.CNPJ(cfe.Dest_CNPJ));
			}

			cupom.CnpjCpfConsumidor = cnpjCpfcons;
			cupom.RazaoSocialCons = cfe.Dest_NomeRazaoSocial;
			cupom.RazaoSocialEmi = cfe.Emit_NomeRazaoSocial;
			cupom.TelefoneEmi = cfe.Emit_Telefone;
			cupom.NomeFantasiaEmi = cfe.Emit_NomeFantasia;
			cupom.EnderecoCompEmi = string.Format("{0} {1} {2} {3} - {4}", cfe.Emit_Logradouro, cfe.Emit_Numero, cfe.Emit_Bairro, cfe.Emit_NomeMunicipio, cfe.Emit_SiglaUF);
			cupom.ValorTotal = cfe.Icms_ValorNF.ToString("n2");

			// The first QR code is computed from the original sale alone. The second also includes
			// the cancellation reply.
			cupom.ImagemQRCancelado = GerarImagemQR(new QRCodeHelper().CalcularValorQRCode(cfe));
			cupom.ImagemQRCancelamento = GerarImagemQR(new QRCodeHelper().CalcularValorQRCode(cfe, retornoCancelamento));


			Image image;
			// If the logo file is missing, the embedded default logo is used. Either image is
			// re-encoded as JPEG bytes for the report.
			if (!File.Exists(CFe.CaminhoLogoEmpresa))
			{
				image = new Bitmap(Rec_Extrato.LogoCfe);
			}
			else
			{
				image = Image.FromFile(CFe.CaminhoLogoEmpresa);
			}

			MemoryStream memoryStream = new MemoryStream();
			image.Save(memoryStream, ImageFormat.Jpeg);
			cupom.LogoContribuinte = memoryStream.ToArray();

			return cupom;

		}

		/// <summary>
		/// Only the digits of the key are encoded as Code 128, with a generated checksum. The
		/// drawing is encoded to PNG at quality 100, re-saved as PNG and returned as a Base64
		/// string.
		/// </summary>
		private static string GerarCodigoBarras(string ChaveAcesso)
		{
			iTextSharp.text.pdf.Barcode128 codbar = new iTextSharp.text.pdf.Barcode128();
			codbar.CodeType = iTextSharp.text.pdf.Barcode.CODE128;
			codbar.ChecksumText = true;
			codbar.GenerateChecksum = true;
			codbar.StartStopText = true;
			codbar.Code = TextoHelper.SomenteNumeros(ChaveAcesso);
			Bitmap bm = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(codbar.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));
			MemoryStream ms = new MemoryStream();
			bm.Save(ms, ImageFormat.Png);
			byte[] byteImage = ms.ToArray();
			return Convert.ToBase64String(byteImage);
		}

		private byte[] GerarImagemQR(string valor)
		{
			QRCodeHelper qRCodeHelper = new QRCodeHelper();
			MemoryStream memoryStream = qRCodeHelper.GerarQRCode(valor);

			// When the QR helper returns no stream, the image field is left null.
			if (memoryStream != null)
				return memoryStream.ToArray();
			else
				return null;

		}

	}
}
