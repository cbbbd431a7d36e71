/*
 * Builds the printable CF-e receipt as a Report Viewer local report. It flattens an NFe entity
 * into view-model lists: header, products, payments, instalments, pickup code and TEF text. It
 * loads embedded report definitions and feeds the lists to the main report, and to subreports
 * through a SubreportProcessing handler. The lists are instance fields filled just before each
 * report is built, and the handler reads them at render time, so they must be loaded first.
 * RetornaBytes renders the main receipt to PDF, while GerarTEF builds a separate report holding
 * only terminal text lines.
 */
using Evvavex.Util;
using iTextSharp.text.pdf;
using Jalritor.NF_e.Entidade;
using Jalritor.NF_e.UtilNFe;
using Jalritor.SAT.Extrato;
using Jalritor.SAT.Extrato.ModelView;
using Jalritor.SAT.ImpressaoCfe;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;

namespace Jalritor.SAT
{
	public class ExtratoCfe
	{
		/// <summary>
		/// Each list is recreated by its Carregar method on every build. Product, payment and
		/// instalment rows carry the spaced access key so subreports can pick theirs by the
		/// ChaveAcesso parameter.
		/// </summary>
		private List<MV_ExtratoCfe> listCfe;

		private List<MV_ExtratoCfe_Produtos> listProdutos;

		private List<MV_ExtratoCfe_FormaPag> listFormas;

		private List<MV_ExtratoCfe_Parcelamentos> listParcelamentos;

		private List<MV_ExtratoCfe_ComprovanteTEF> listComprovanteTEF;

		private List<MV_ExtratoCfe_ComprovanteSenhaRetirada> listComprovanteSenhaRetirada;

		public NFe CFe
		{
			get;
			set;
		}

		public ExtratoCfe(NFe nfe)
		{
			this.CFe = nfe;
		}

		/// <summary>
		/// Builds the main receipt without TEF lines and renders it as PDF on a page 29.7 cm tall
		/// with a 0.2 cm left margin. The display name is the access key, an underscore and today's
		/// date as dd/MM/yyyy.
		/// </summary>
		public byte[] RetornaBytes()
		{
			Microsoft.Reporting.WebForms.ReportViewer reportViewer = this.GerarExtrato(null);
			string mimeType = string.Empty;
			string encoding = string.Empty;
			string fileNameExtension = string.Empty;
			string[] streams = null;
			Microsoft.Reporting.WebForms.Warning[] warningArray = null;
			Microsoft.Reporting.WebForms.Report localReport = reportViewer.LocalReport;
			string[] partesNomeExibicao = new string[3];
			partesNomeExibicao[0] = this.CFe.Ide_ChaveAcessoNFe;
			partesNomeExibicao[1] = "_";
			DateTime now = DateTime.Now;
			partesNomeExibicao[2] = now.ToString("dd/MM/yyyy");
			localReport.DisplayName = string.Concat(partesNomeExibicao);
			string deviceInfo = "<DeviceInfo>";
			deviceInfo = string.Concat(deviceInfo, "<PageHeight>29.7cm</PageHeight>");
			deviceInfo = string.Concat(deviceInfo, " <MarginLeft>0.2cm</MarginLeft>");
			deviceInfo = string.Concat(deviceInfo, "</DeviceInfo>");
			return reportViewer.LocalReport.Render("PDF", deviceInfo, out mimeType, out encoding, out fileNameExtension, out streams, out warningArray);
		}

		public Microsoft.Reporting.WebForms.ReportViewer GerarExtrato(List<string> listTextoTEF = null)
		{
			return this.Gerar_ReportViewer(listTextoTEF);
		}

		public Microsoft.Reporting.WebForms.ReportViewer GerarTEF(List<string> listTextoTEF)
		{
			return this.Gerar_TEF(listTextoTEF);
		}

		private Microsoft.Reporting.WebForms.ReportViewer Gerar_ReportViewer(List<string> listTextoTEF)
		{
			// Order matters: CarregarDadosExtratoCfe may overwrite CFe.Ide_NumeroCFe, either from
			// the XML or to 0 in ambiente 2, before CarregarParcelamentos copies that number into
			// the instalment rows.
			this.CarregarDadosExtratoCfe();
			this.CarregarProdutos();
			this.CarregarParcelamentos();
			this.CarregarFormasPagamentos();
			this.CarregarComprovanteSenhaRetirada();
			Microsoft.Reporting.WebForms.ReportViewer reportViewer = new Microsoft.Reporting.WebForms.ReportViewer()
			{
				Visible = true
			};
			MemoryStream memoryStream = new MemoryStream(Rec_Extrato.ExtratoCfe);
			reportViewer.LocalReport.LoadReportDefinition(memoryStream);
			MemoryStream memoryStream1 = new MemoryStream(Rec_Extrato.ExtratoCfe_Produtos);
			reportViewer.LocalReport.LoadSubreportDefinition("dts_produtos", memoryStream1);
			memoryStream1 = new MemoryStream(Rec_Extrato.ExtratoCfe_FormasPagamento);
			reportViewer.LocalReport.LoadSubreportDefinition("dts_forma_pagamento", memoryStream1);
			memoryStream1 = new MemoryStream(Rec_Extrato.ExtratoCFe_Parcelamentos);
			reportViewer.LocalReport.LoadSubreportDefinition("dts_parcelamentos", memoryStream1);
			memoryStream1 = new MemoryStream(Rec_Extrato.ExtratoCfe_ComprovanteSenhaRetirada);
			reportViewer.LocalReport.LoadSubreportDefinition("dts_comprovanteSenhaRetirada", memoryStream1);
			// Subreports get no data sources here; the handler below supplies them each time the
			// engine processes a subreport instance.
			reportViewer.LocalReport.SubreportProcessing += new Microsoft.Reporting.WebForms.SubreportProcessingEventHandler(this.LocalReport_SubreportProcessing);
			reportViewer.LocalReport.DataSources.Clear();
			reportViewer.LocalReport.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_extrato_cfe", this.listCfe));
			Microsoft.Reporting.WebForms.ReportParameter[] reportParameter = new Microsoft.Reporting.WebForms.ReportParameter[] { new Microsoft.Reporting.WebForms.ReportParameter("mensagemAdicional", this.CFe.MensagemAdicionalParcelamentos) };
			reportViewer.LocalReport.SetParameters(reportParameter);
			reportViewer.LocalReport.Refresh();
			return reportViewer;
		}

		/// <summary>
		/// Called once per subreport instance, and ReportPath selects the list. Products, payments
		/// and instalments are filtered to rows whose ChaveAcesso equals the first value of the
		/// subreport's ChaveAcesso parameter, so that value must use the same spaced format. TEF
		/// and pickup-code lists are passed whole.
		/// </summary>
		private void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
		{
			if (e.ReportPath == "dts_produtos")
			{
				e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_produtos", (
					from x in this.listProdutos
					where x.ChaveAcesso.Equals(e.Parameters["ChaveAcesso"].Values[0])
					select x).ToList<MV_ExtratoCfe_Produtos>()));
			}
			if (e.ReportPath == "dts_forma_pagamento")
			{
				e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_forma_pagamento", (
					from x in this.listFormas
					where x.ChaveAcesso.Equals(e.Parameters["ChaveAcesso"].Values[0])
					select x).ToList<MV_ExtratoCfe_FormaPag>()));
			}
			if (e.ReportPath == "dts_parcelamentos")
			{
				e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_parcelamento", (
					from x in this.listParcelamentos
					where x.ChaveAcesso.Equals(e.Parameters["ChaveAcesso"].Values[0])
					select x).ToList<MV_ExtratoCfe_Parcelamentos>()));
			}
			if (e.ReportPath == "dts_comprovante_tef")
			{
				e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_comprovante_tef", this.listComprovanteTEF));
			}
			if (e.ReportPath == "dts_comprovanteSenhaRetirada")
			{
				e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("MV_ComprovanteSenhaRetirada", this.listComprovanteSenhaRetirada));
			}
		}

		private void CarregarDadosExtratoCfe()
		{
			this.listCfe = new List<MV_ExtratoCfe>();
			MV_ExtratoCfe mVExtratoCfe = this.CarregarDadosCFe(this.CFe);
			this.listCfe.Add(mVExtratoCfe);
		}

		/// <summary>
		/// Maps the entity to the single header row. Besides formatting, it can change nfe itself:
		/// a number of 0 is refilled from XmlEnvio, and ambiente 2 forces the number to 0.
		/// </summary>
		private MV_ExtratoCfe CarregarDadosCFe(NFe nfe)
		{
			Image bitmap;
			var mVExtratoCfe = new MV_ExtratoCfe();
			Barcode128 barcode128 = new Barcode128()
			{
				CodeType = 9,
				ChecksumText = true,
				GenerateChecksum = true,
				StartStopText = true,
				Code = TextoHelper.SomenteNumeros(nfe.Ide_ChaveAcessoNFe)
			};
			// A Code 128 barcode of the key's digits, drawn black on white, is encoded as PNG and
			// stored as Base64 text.
			Bitmap bitmap1 = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(barcode128.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));
			MemoryStream memoryStream1 = new MemoryStream();
			bitmap1.Save(memoryStream1, ImageFormat.Png);
			byte[] array = memoryStream1.ToArray();
			mVExtratoCfe.ImagemCodigoBarrasChave = Convert.ToBase64String(array);
			// Working right to left, the pattern inserts a space before each 4-character group
			// except a group that starts the string. For example "12345678" becomes "1234 5678"
			// and "123456" becomes "12 3456".
			mVExtratoCfe.ChaveAcesso = Regex.Replace(TextoHelper.SomenteNumeros(nfe.Ide_ChaveAcessoNFe), "(?!^).{4}", " $0", RegexOptions.RightToLeft);
			mVExtratoCfe.CnpjEmi = FormatHelper.CNPJ(nfe.Emit_CNPJ);
			mVExtratoCfe.DataHoraEmissao = nfe.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss");
			mVExtratoCfe.EnderecoCompEmi = string.Format("{0} {1} {2} {3} - {4}", new object[] { nfe.Emit_Logradouro, nfe.Emit_Numero, nfe.Emit_Bairro, nfe.Emit_NomeMunicipio, nfe.Emit_SiglaUF });
			mVExtratoCfe.TelefoneEmi = nfe.Emit_Telefone;
			mVExtratoCfe.IeEmi = nfe.Emit_InscricaoEstadual;
			mVExtratoCfe.ImEmi = nfe.Emit_InscricaoMunicipal;
			int? ideNumeroCFe = nfe.Ide_NumeroCFe;
			// Runs only when the number is present and equal to 0; a null number skips it. The
			// first nCFe and nserieSAT elements of XmlEnvio supply the number and the series.
			if (ideNumeroCFe.GetValueOrDefault() == 0 && ideNumeroCFe.HasValue)
			{
				XmlDocument xmlDocument = new XmlDocument();
				xmlDocument.LoadXml(nfe.XmlEnvio);
				nfe.Ide_NumeroCFe = new int?(ConversorHelper.Int(xmlDocument.GetElementsByTagName("nCFe")[0].InnerText));
				nfe.Ide_SerieSat = xmlDocument.GetElementsByTagName("nserieSAT")[0].InnerText;
			}
			if (nfe.Ide_Ambiente == 2)
			{
				nfe.Ide_NumeroCFe = new int?(0);
			}
			ideNumeroCFe = nfe.Ide_NumeroCFe;
			// Padded to six digits, so 123 gives "000123". In ambiente 2, or with a null number,
			// the result is "000000".
			mVExtratoCfe.NumeroCfe = ideNumeroCFe.ToString().PadLeft(6, '0');
			mVExtratoCfe.NumeroSerieSat = nfe.Ide_SerieSat;
			mVExtratoCfe.DataHoraAut = FormatHelper.DataHora(nfe.DataHoraAutorizacao, FormatHelper.FormatHoraMinuto.Nao);
			string cnpjCpfConsumidor = string.Empty;
			// The consumer document is shown only when the CPF is not eleven zeros and the CNPJ is
			// not fourteen zeros. CPF is preferred over CNPJ, and if both are empty the text stays
			// empty.
			if (!nfe.Dest_CPF.Equals("00000000000") && !nfe.Dest_CNPJ.Equals("00000000000000"))
			{
				if (!string.IsNullOrEmpty(nfe.Dest_CPF))
				{
					cnpjCpfConsumidor = string.Format("{0}", FormatHelper.CPF(nfe.Dest_CPF));
				}
				else if (!string.IsNullOrEmpty(nfe.Dest_CNPJ))
				{
					cnpjCpfConsumidor = string.Format("{0}", FormatHelper.CNPJ(nfe.Dest_CNPJ));
				}
			}
			mVExtratoCfe.CnpjCpfConsumidor = cnpjCpfConsumidor;
			mVExtratoCfe.RazaoSocialCons = nfe.Dest_NomeRazaoSocial;
			mVExtratoCfe.RazaoSocialEmi = nfe.Emit_NomeRazaoSocial;
			mVExtratoCfe.NomeFantasia = nfe.Emit_NomeFantasia;
			mVExtratoCfe.ValorTotal = nfe.Icms_ValorNF.ToString("n2");
			// Sums item totals from this.CFe, which is the same entity the only caller passes as
			// nfe.
			mVExtratoCfe.ValorTotalBruto = ((IEnumerable<NFeItem>)this.CFe.ListaItens).Sum<NFeItem>((NFeItem x) => x.Prod_ValorTotalProdutos).ToString("n2");
			mVExtratoCfe.ValorTotalTrib = nfe.Icms_ValorTatalAproxTrib.ToString("n2");
			mVExtratoCfe.ValorDesconto = nfe.Icms_ValorTotalDesconto;
			mVExtratoCfe.ValorFrete = nfe.Icms_ValorTotalFrete;
			mVExtratoCfe.ValorDespesas = nfe.Icms_ValorTotalOutro;
			// The consumer address is built only if street, number, district or city is non-empty.
			// A number of "0" is blanked and a complement gets a leading space.
			if (!string.IsNullOrEmpty(nfe.Dest_Logradouro) || !string.IsNullOrEmpty(nfe.Dest_Numero) || !string.IsNullOrEmpty(nfe.Dest_Bairro) || !string.IsNullOrEmpty(nfe.Dest_NomeMunicipio))
			{
				object[] partesEnderecoConsumidor = new object[] { nfe.Dest_Logradouro, null, null, null, null };
				partesEnderecoConsumidor[1] = (nfe.Dest_Numero == "0" ? string.Empty : nfe.Dest_Numero);
				partesEnderecoConsumidor[2] = (this.CFe.Dest_Complemento != "" ? string.Concat(" ", this.CFe.Dest_Complemento) : "");
				partesEnderecoConsumidor[3] = nfe.Dest_Bairro;
				partesEnderecoConsumidor[4] = nfe.Dest_NomeMunicipio;
				mVExtratoCfe.EnderecoCompCons = string.Format("{0} {1}, {2} {3} - {4}", partesEnderecoConsumidor);
			}
			mVExtratoCfe.InfoComplementares = nfe.Info_Complementares;
			if (nfe.Ide_Ambiente == 2)
			{
				// Receipts in ambiente 2 get a no-fiscal-value notice placed before the
				// complementary info.
				mVExtratoCfe.InfoComplementares = string.Format("{0} {1}", " EMITIDA EM AMBIENTE DE HOMOLOGAÇÃO SEM VALOR FISCAL\n\r", mVExtratoCfe.InfoComplementares);
			}
			if (!string.IsNullOrEmpty(nfe.xMsg))
			{
				mVExtratoCfe.MensagemFisco = nfe.xMsg;
			}
			mVExtratoCfe.ImagemQR = this.GerarImagemQR(nfe);
			// Uses the logo file when it exists, otherwise the embedded default, and stores the
			// image as JPEG bytes.
			if (File.Exists(this.CFe.CaminhoLogoEmpresa))
			{
				bitmap = Image.FromFile(this.CFe.CaminhoLogoEmpresa);
			}
			else
			{
				bitmap = new Bitmap(Rec_Extrato.LogoCfe);
			}
			MemoryStream memoryStream2 = new MemoryStream();
			bitmap.Save(memoryStream2, ImageFormat.Jpeg);
			mVExtratoCfe.LogoContribuinte = memoryStream2.ToArray();
			// Leaves QtdTotalItens holding the item count as text, so 3 items give "3". With no
			// items the loop never runs and the field stays unset.
			for (int i = 1; i <= this.CFe.ListaItens.Count<NFeItem>(); i++)
			{
				mVExtratoCfe.QtdTotalItens = i.ToString();
			}
			return mVExtratoCfe;
		}

		private void CarregarFormasPagamentos()
		{
			this.listFormas = new List<MV_ExtratoCfe_FormaPag>();
			// Payment codes 3 and 4 are merged into one line valued at their sum and labelled with
			// the description for code 3. This line is added only when the sum is above zero. For
			// example, 3 → 50, 4 → 30 and 1 → 20 yield a line of 80 followed by a line of 20.
			decimal valorCartao = Enumerable.Sum(Enumerable.Select<NFeFormaPagamento, decimal>(Enumerable.Where<NFeFormaPagamento>(this.CFe.ListaFormasPagamento, (NFeFormaPagamento x) => {
				if (x.FormaPagamento == 3)
				{
					return true;
				}
				return x.FormaPagamento == 4;
			}), (NFeFormaPagamento x) => x.Valor));
			if (valorCartao > 0M)
			{
				MV_ExtratoCfe_FormaPag mVExtratoCfeFormaPag = new MV_ExtratoCfe_FormaPag()
				{
					ChaveAcesso = Regex.Replace(TextoHelper.SomenteNumeros(this.CFe.Ide_ChaveAcessoNFe), "(?!^).{4}", " $0", RegexOptions.RightToLeft),
					Forma = NotaFiscalHelper.RetornaDescricaoFormaPagamento(3, DateTime.Now),
					Valor = valorCartao.ToString("n2")
				};
				this.listFormas.Add(mVExtratoCfeFormaPag);
			}
			// All other codes get one line each, in list order, using their own due date for the
			// description.
			foreach (NFeFormaPagamento formaPagamento in this.CFe.ListaFormasPagamento)
			{
				if (formaPagamento.FormaPagamento == 3 || formaPagamento.FormaPagamento == 4)
				{
					continue;
				}
				MV_ExtratoCfe_FormaPag mVExtratoCfeFormaPag1 = new MV_ExtratoCfe_FormaPag()
				{
					ChaveAcesso = Regex.Replace(TextoHelper.SomenteNumeros(this.CFe.Ide_ChaveAcessoNFe), "(?!^).{4}", " $0", RegexOptions.RightToLeft),
					Forma = NotaFiscalHelper.RetornaDescricaoFormaPagamento(formaPagamento.FormaPagamento, formaPagamento.DataVencimento),
					Valor = formaPagamento.Valor.ToString("n2")
				};
				this.listFormas.Add(mVExtratoCfeFormaPag1);
			}
		}

		private void CarregarParcelamentos()
		{
			this.listParcelamentos = new List<MV_ExtratoCfe_Parcelamentos>();
			foreach (NFeFormaPagamento formaPagamento in this.CFe.ListaFormasPagamento)
			{
				// Only payments with code 5 become instalment rows, one per payment. Each row
				// repeats issuer data with that payment's due date and value, and here the CF-e
				// number is not padded.
				if (formaPagamento.FormaPagamento != 5)
				{
					continue;
				}
				MV_ExtratoCfe_Parcelamentos mVExtratoCfeParcelamento = new MV_ExtratoCfe_Parcelamentos()
				{
					ChaveAcesso = Regex.Replace(TextoHelper.SomenteNumeros(this.CFe.Ide_ChaveAcessoNFe), "(?!^).{4}", " $0", RegexOptions.RightToLeft),
					RazaoSocialEmi = this.CFe.Emit_NomeRazaoSocial,
					CnpjEmi = FormatHelper.CNPJ(this.CFe.Emit_CNPJ),
					IeEmi = this.CFe.Emit_InscricaoEstadual,
					EnderecoCompEmi = string.Format("{0} {1} {2} {3} - {4}", new object[] { this.CFe.Emit_Logradouro, this.CFe.Emit_Numero, this.CFe.Emit_Bairro, this.CFe.Emit_NomeMunicipio, this.CFe.Emit_SiglaUF }),
					TelefoneEmi = this.CFe.Emit_Telefone,
					NumeroCfe = this.CFe.Ide_NumeroCFe.ToString(),
					DataHoraEmissao = this.CFe.Ide_DataHoraEmissao.ToString("dd/MM/yyyy HH:mm:ss"),
					Vencimento = formaPagamento.DataVencimento.ToString("dd/MM/yyyy"),
					Valor = formaPagamento.Valor.ToString("n2"),
					Cliente = this.CFe.Dest_NomeRazaoSocial
				};
				this.listParcelamentos.Add(mVExtratoCfeParcelamento);
			}
		}

		private void CarregarProdutos()
		{
			this.listProdutos = new List<MV_ExtratoCfe_Produtos>();
			foreach (NFeItem item in this.CFe.ListaItens)
			{
				MV_ExtratoCfe_Produtos mVExtratoCfeProduto = new MV_ExtratoCfe_Produtos()
				{
					ChaveAcesso = Regex.Replace(TextoHelper.SomenteNumeros(this.CFe.Ide_ChaveAcessoNFe), "(?!^).{4}", " $0", RegexOptions.RightToLeft),
					Codigo = item.Prod_Codigo,
					Quantidade = item.Prod_QuantidadeComercial,
					Unidade = item.Prod_UnidadeComercial,
					ValorUnitario = item.Prod_ValorUnitario,
					ValorDesconto = item.Prod_ValorTotalDesconto,
					ValorTotal = item.Prod_ValorTotalProdutos
				};
				if (!string.IsNullOrEmpty(item.Prod_InfoAdicionais))
				{
					mVExtratoCfeProduto.InfoAdicionais = item.Prod_InfoAdicionais.ToUpper();
				}
				// The text is "seq code text": the sequence padded to 4, then the EAN padded to 14
				// when present, else the product code padded to 8. For example, item 1 with code
				// "123", no EAN and text "ARROZ" gives "0001 00000123 ARROZ", which is 19
				// characters.
				object[] partesDescricao = new object[] { item.NumeroSequencialItem.ToString().PadLeft(4, '0'), null, null };
				partesDescricao[1] = (!string.IsNullOrEmpty(item.Prod_CodigoEAN) ? item.Prod_CodigoEAN.PadLeft(14, '0') : item.Prod_Codigo.PadLeft(8, '0'));
				partesDescricao[2] = item.Prod_Descricao;
				string descricao = string.Format("{0} {1} {2}", partesDescricao);
				// Up to 30 characters fit the short field. Over 56, index 1 through 56 goes to the
				// full-width line, and from index 57 at most 30 characters go to the short field.
				// Between 31 and 56, everything from index 1 goes to the full-width line.
				if (descricao.Length <= 30)
				{
					mVExtratoCfeProduto.Descricao = descricao.ToUpper();
				}
				else if (descricao.Length > 56)
				{
					mVExtratoCfeProduto.DescricaoLinhaInteira = descricao.ToUpper().Substring(1, 56);
					if (descricao.Substring(57).Length <= 30)
					{
						mVExtratoCfeProduto.Descricao = descricao.ToUpper().Substring(57);
					}
					else
					{
						mVExtratoCfeProduto.Descricao = descricao.ToUpper().Substring(57, 30);
					}
				}
				else
				{
					mVExtratoCfeProduto.DescricaoLinhaInteira = descricao.ToUpper().Substring(1);
				}
				this.listProdutos.Add(mVExtratoCfeProduto);
			}
		}

		/// <summary>
		/// Produces one TEF row per text line; a null list yields an empty list.
		/// </summary>
		private void CarregarComprovanteTEF(List<string> listTextoTEF)
		{
			this.listComprovanteTEF = new List<MV_ExtratoCfe_ComprovanteTEF>();
			if (listTextoTEF != null)
			{
				foreach (string textoComprovante in listTextoTEF)
				{
					MV_ExtratoCfe_ComprovanteTEF mVExtratoCfeComprovanteTEF = new MV_ExtratoCfe_ComprovanteTEF()
					{
						TextoComprovante = textoComprovante
					};
					this.listComprovanteTEF.Add(mVExtratoCfeComprovanteTEF);
				}
			}
		}

		private void CarregarComprovanteSenhaRetirada()
		{
			this.listComprovanteSenhaRetirada = new List<MV_ExtratoCfe_ComprovanteSenhaRetirada>();
			// Yields at most one row, and only when both title and value are non-empty.
			if (!string.IsNullOrEmpty(this.CFe.ComprovanteSenhaRetiradaTitulo) && !string.IsNullOrEmpty(this.CFe.ComprovanteSenhaRetiradaValor))
			{
				MV_ExtratoCfe_ComprovanteSenhaRetirada mVExtratoCfeComprovanteSenhaRetirada = new MV_ExtratoCfe_ComprovanteSenhaRetirada()
				{
					Titulo = this.CFe.ComprovanteSenhaRetiradaTitulo,
					Valor = this.CFe.ComprovanteSenhaRetiradaValor
				};
				this.listComprovanteSenhaRetirada.Add(mVExtratoCfeComprovanteSenhaRetirada);
			}
		}

		/// <summary>
		/// Returns null when the QR helper returns no stream.
		/// </summary>
		private byte[] GerarImagemQR(NFe nfe)
		{
			byte[] array;
			QRCodeHelper qRCodeHelper = new QRCodeHelper();
			MemoryStream memoryStream = qRCodeHelper.GerarQRCode(qRCodeHelper.CalcularValorQRCode(nfe));
			if (memoryStream == null)
			{
				array = null;
			}
			else
			{
				array = memoryStream.ToArray();
			}
			return array;
		}

		/// <summary>
		/// Builds a standalone report whose only data source is the TEF rows rebuilt from
		/// listTextoTEF.
		/// </summary>
		private Microsoft.Reporting.WebForms.ReportViewer Gerar_TEF(List<string> listTextoTEF)
		{
			this.CarregarComprovanteTEF(listTextoTEF);
			Microsoft.Reporting.WebForms.ReportViewer reportViewer = new Microsoft.Reporting.WebForms.ReportViewer()
			{
				Visible = true
			};
			MemoryStream memoryStream = new MemoryStream(Rec_Extrato.ExtratoCfe_ComprovanteTEF);
			reportViewer.LocalReport.LoadReportDefinition(memoryStream);
			reportViewer.LocalReport.DataSources.Clear();
			reportViewer.LocalReport.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("dts_comprovante_tef", this.listComprovanteTEF));
			reportViewer.LocalReport.Refresh();
			return reportViewer;
		}
	}
}
