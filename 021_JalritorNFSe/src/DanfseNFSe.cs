/*
 * Builds the printable PDF of a service invoice (NFS-e) from a CAD_NFSe entity and its service
 * configuration using an embedded local report, and writes that PDF to disk. GerarDanfse picks the
 * RPS layout or the invoice layout, renders it through GerarDANFSE_ReportViewer, and then saves it
 * with SalvarDanfsePDF. The main report gets one row from CarregarDadosNFSE. The items subreport
 * is filled during rendering through the SubreportProcessing handler, which calls
 * CarregarDadosItens. CarregarDadosNFSE must run first because it sets _ocultarCodigoVerificacao
 * and rewrites _nfse.MensagemAdicional, and both are read later in the render.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using Jalritor.NFS_e.Danfse;
using Jalritor.NFS_e.Danfse.ModelView;
using Jalritor.NFS_e.Entidade;
using Microsoft.Reporting.WebForms;
using Jalritor.Util;
using Evvavex.Util;
using iTextSharp.text.pdf;
using Evvavex.Cryptography;

namespace Jalritor.NFS_e
{
    public class DanfseNFSe
    {
        /// <summary>
        /// Defaults to false and is set only inside CarregarDadosNFSE. Its value becomes the report
        /// parameter, so it must be set before SetParameters runs.
        /// </summary>
        private bool _ocultarCodigoVerificacao { get; set; }

        private CAD_NFSe _nfse { get; set; }
        private SIS_ServicoNFSe _servNfse { get; set; }

        public DanfseNFSe(CAD_NFSe nfse, SIS_ServicoNFSe servNfse)
        {
            this._nfse = nfse;
            this._servNfse = servNfse;
        }

        public MemoryStream GerarDanfse()
        {
            var gerarImpressaoRPS = false;

            // For municipality code 4309407, or while the invoice is still awaiting processing,
            // the RPS layout and RPS file name are used instead of the invoice ones.
            if (_nfse.Emi_Cod_MunicipioIBGE == 4309407 || _nfse.Situacao == TipoSituacaoNFSe.Aguardando)
                gerarImpressaoRPS = true;

            var msDanfse = GerarDANFSE_ReportViewer(gerarImpressaoRPS);

            // The stream is returned in every case, but it is written to disk only when
            // SituacaoInfo holds no "Erro:" marker.
            if (!_nfse.SituacaoInfo.Contains("Erro:"))
                SalvarDanfsePDF(msDanfse, gerarImpressaoRPS);

            return msDanfse;
        }

        public void SalvarDanfsePDF(MemoryStream msDanfe, bool gerarImpressaoRPS)
        {
            // On entry ArquivoPDF holds the target directory; at the end this method overwrites it
            // with the full file path.
            var caminhoPdf = _nfse.ArquivoPDF;

            if (!Directory.Exists(caminhoPdf))
            {
                Directory.CreateDirectory(caminhoPdf);
            }

            var arquivo = string.Empty;
            // National-environment invoices are named by access key, others by invoice number, and
            // the RPS case overrides both; for example NumeroRPS 15 and CodEmpresas 3 give
            // rps_15_3.pdf.
            if (_nfse.UtilizaNFSeAmbienteNacional)
                arquivo = $"nfse_{_nfse.ChaveAcessoNFSe}_{_nfse.CodEmpresas}.pdf";
            else
                arquivo = $"nfse_{_nfse.NumeroNFSe}_{_nfse.CodEmpresas}.pdf";

            if (gerarImpressaoRPS)
                arquivo = $"rps_{_nfse.NumeroRPS}_{_nfse.CodEmpresas}.pdf";

            // Appends a trailing backslash when the path does not already end with one, so
            // "C:\pdf" becomes "C:\pdf\" before the file name is joined.
            if (!caminhoPdf.LastIndexOf("\\").Equals(caminhoPdf.Length - 1))
                caminhoPdf += "\\";

            var arquivoPdf = caminhoPdf + arquivo;

            // The old file is deleted first because FileMode.CreateNew throws an IOException when
            // the file already exists.
            if (File.Exists(arquivoPdf))
                File.Delete(arquivoPdf);

            Byte[] bytes = msDanfe.ToArray();
            FileStream fs = new FileStream(arquivoPdf, FileMode.CreateNew, FileAccess.ReadWrite);
            fs.Write(bytes, 0, (int)bytes.Length);
            fs.Close();
            _nfse.ArquivoPDF = arquivoPdf;
        }

        private MemoryStream GerarDANFSE_ReportViewer(bool gerarImpressaoRPS)
        {
            var reportViewer = new ReportViewer();

            Stream reportStreamDANFSE;

            // Both layouts come from report definitions embedded as byte arrays in resources; the
            // RPS flag decides which one is loaded.
            if (gerarImpressaoRPS)
                reportStreamDANFSE = new MemoryStream(Jalritor.NFS_e.Danfse.Visual.Rec_Danfse.Danfse_RPS);
            else
                reportStreamDANFSE = new MemoryStream(Jalritor.NFS_e.Danfse.Visual.Rec_Danfse.Danfse);

            reportViewer.LocalReport.LoadReportDefinition(reportStreamDANFSE);

            Stream reportStreamDANFSE_Itens = new MemoryStream(Jalritor.NFS_e.Danfse.Visual.Rec_Danfse.Danfse_Itens_Sub);
            // The subreport name "DanfseItens" must match the ReportPath checked in
            // LocalReport_SubreportProcessing, or the items subreport receives no data.
            reportViewer.LocalReport.LoadSubreportDefinition("DanfseItens", reportStreamDANFSE_Itens);
            reportViewer.LocalReport.SubreportProcessing += LocalReport_SubreportProcessing;

            reportViewer.LocalReport.DataSources.Clear();

            // This call must stay ahead of SetParameters, because building the data sets the
            // verification-code flag that the parameter reads.
            var dataSource = CarregarDadosDANFSE();
            reportViewer.LocalReport.DataSources.Add(new ReportDataSource("dst_danfse", dataSource));

            reportViewer.LocalReport.SetParameters(new ReportParameter("OcultarCodigoVerificacao", _ocultarCodigoVerificacao.ToString()));

            reportViewer.LocalReport.Refresh();

            string mimeType = string.Empty;
            string encoding = string.Empty;
            string fileNameExtension = string.Empty;
            Warning[] warnings = null;
            string[] streamIds = null;
            reportViewer.LocalReport.DisplayName = _nfse.NumeroNFSe + "_" + DateTime.Now.ToString("dd/MM/yyyy");

            // Renders to PDF with no device info and ignores the returned MIME type, encoding,
            // extension, stream ids and warnings. Subreport data is requested during this call.
            byte[] bytes = reportViewer.LocalReport.Render("PDF", null, out mimeType, out encoding, out fileNameExtension, out streamIds, out warnings);

            return new MemoryStream(bytes);
        }

        /// <summary>
        /// Runs during rendering for each subreport instance. Only the items subreport gets data,
        /// and that data is rebuilt on every call from the current _nfse state.
        /// </summary>
        private void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
        {
            if (e.ReportPath == "DanfseItens")
            {
                var dataSource = CarregarDadosItens();
                e.DataSources.Add(new ReportDataSource("dst_Itens", dataSource));
            }
        }

        /// <summary>
        /// Wraps the single invoice row in a list, because the report data source takes a
        /// collection.
        /// </summary>
        public IList<MV_Danfse> CarregarDadosDANFSE()
        {
            IList<MV_Danfse> listDanfse = new List<MV_Danfse>();

            MV_Danfse danfse = CarregarDadosNFSE();
            listDanfse.Add(danfse);

            return listDanfse;
        }

        /// <summary>
        /// Besides filling the view model, this method changes state: it sets
        /// _ocultarCodigoVerificacao and replaces _nfse.MensagemAdicional with the full "other
        /// information" text.
        /// </summary>
        public MV_Danfse CarregarDadosNFSE()
        {
            MV_Danfse danfse = new MV_Danfse();

            Image image;

            #region Logo
            // A missing logo file is replaced by a 1x1 bitmap, so the report always gets JPEG
            // bytes. The prefecture logo below follows the same rule.
            if (!File.Exists(_nfse.CaminhoLogoEmpresa))
            {
                image = new Bitmap(1, 1);
            }
            else
            {
                image = Image.FromFile(_nfse.CaminhoLogoEmpresa);
            }

            var ms = new MemoryStream();
            image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);

            danfse.LogoEmpresa = ms.ToArray();
            #endregion Logo

            if (!File.Exists(_nfse.CaminhoLogoPrefeitura))
            {
                image = new Bitmap(1, 1);
            }
            else
            {
                image = Image.FromFile(_nfse.CaminhoLogoPrefeitura);
            }

            ms = new MemoryStream();
            image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg);

            danfse.LogoPrefeitura = ms.ToArray();

            danfse.NumeroRps = _nfse.NumeroRPS;
            danfse.SerieRps = _nfse.SerieRPS;
            // For the Infisc_1_1 provider the note number is left-padded to nine digits, for
            // example "123" becomes "000000123", and the verification code is hidden; the NFS-e
            // number is shown later as an access key instead.
            if (_servNfse.Provedor == Provedor.Infisc_1_1)
            {
                danfse.NumeroNota = _nfse.NumeroNota.PadLeft(9, '0');
                _ocultarCodigoVerificacao = true;
            }
            else
            {
                danfse.NumeroNota = _nfse.NumeroNFSe;
                _ocultarCodigoVerificacao = false;
            }
            danfse.DataEmissao = FormatHelper.DataHora(_nfse.DataEmissao, FormatHelper.FormatHoraMinuto.SemSegundo);
            danfse.CodigoVerificacao = _nfse.Codigo_Verificacao;
            danfse.NomePrefeitura = _servNfse.NomePrefeitura;
            danfse.SitePrefeitura = string.Empty; ;
            danfse.NomeFantasia = string.Empty;
            // Turns the XML-escaped "&amp;" back into "&" for display; the customer name below
            // gets the same treatment.
            danfse.RazaoSocial = _nfse.Emi_RazaoSocial.Replace("&amp;", "&");
            danfse.InscricaoEstadual = _nfse.Emi_Inscricao_Estadual;
            danfse.InscricaoMunicipal = _nfse.Emi_Inscricao_Municipal;
            danfse.Telefone = _nfse.Emi_Telefone;
            danfse.Cpf_Cnpj = FormatHelper.CPF_CNPJ(_nfse.Emi_CPF_CNPJ);
            danfse.Endereco = _nfse.Emi_Logradouro;
            danfse.Numero = _nfse.Emi_Numero;
            danfse.Bairro = _nfse.Emi_Bairro;
            danfse.Cep = _nfse.Emi_CEP;
            danfse.Municipio = _nfse.Emi_Municipio;
            danfse.Estado = _nfse.Emi_Estado;
            danfse.Email = _nfse.Emi_email;
            danfse.Site = string.Empty;
            danfse.Cli_NomeFantasial = string.Empty;
            danfse.Cli_RazaoSocial = _nfse.Cli_RazaoSocial.Replace("&amp;", "&");
            danfse.Cli_Cpf_Cnpj = FormatHelper.CPF_CNPJ(_nfse.Cli_CPF_CNPJ);
            danfse.Cli_InscricaoMunicipal = _nfse.Cli_Inscricao_Municipal;
            danfse.Cli_InscricaoEstadual = _nfse.Cli_Inscricao_Estadual;
            danfse.Cli_Endereco = _nfse.Cli_Logradouro;
            danfse.Cli_Numero = _nfse.Cli_Numero;
            // Prefixes a non-empty complement with ", " so the report can print it straight after
            // the street number; an empty complement yields "".
            danfse.Cli_Complemento = string.IsNullOrEmpty(_nfse.Cli_Complemento.String()) ? "" : ", " + _nfse.Cli_Complemento;
            danfse.Cli_Bairro = _nfse.Cli_Bairro;
            danfse.Cli_Cep = _nfse.Cli_CEP;
            danfse.Cli_Municipio = _nfse.Cli_Municipio;
            danfse.Cli_Estado = _nfse.Cli_Estado;
            danfse.Cli_Email = _nfse.Cli_email;
            danfse.Cli_Telefone = FormatHelper.Telefone(_nfse.Cli_Telefone);

            var fatura = string.Empty;
            // Each installment adds one bracketed segment, with no separator between segments. A
            // down-payment entry shows "À Vista" in place of its date.
            foreach (var item in _nfse.Fatura)
            {
                if (item.Entrada)
                {
                    fatura += string.Format("[À Vista | R$ {0}]", FormatHelper.Valor(item.Valor, 2, 2));
                }
                else
                {
                    fatura += string.Format("[{0} | R$ {1}]", FormatHelper.Data(item.Data, FormatHelper.FormatData.Normal_2digitos), FormatHelper.Valor(item.Valor, 2, 2));
                }
            }
            danfse.Fatura = fatura;

            danfse.Pis = FormatHelper.Valor(_nfse.PIS.ToString(), 2, 2);
            danfse.Cofins = FormatHelper.Valor(_nfse.Cofins.ToString(), 2, 2);
            danfse.Csll = FormatHelper.Valor(_nfse.CSLL.ToString(), 2, 2);
            danfse.Irrf = FormatHelper.Valor(_nfse.IRRF.ToString(), 2, 2);
            danfse.Inss = FormatHelper.Valor(_nfse.INSS.ToString(), 2, 2);
            danfse.ISSQN_Retido = FormatHelper.Valor(_nfse.ISSQN_Retido.ToString(), 2, 2);
            danfse.Outras_Deducoes = FormatHelper.Valor(_nfse.Outras_Deducoes.ToString(), 2, 2);
            danfse.Total_Retencoes = FormatHelper.Valor(_nfse.Outras_Retencoes.ToString(), 2, 2);
            danfse.Desconto_Condicional = "0";
            danfse.Desconto_Incondicional = FormatHelper.Valor(_nfse.Desconto_Incondicional.ToString(), 2, 2);

            // The returned (Ret_) base of calculation takes priority when it is positive;
            // otherwise the locally computed base is shown.
            if (_nfse.Ret_BaseCalculo > 0)
            {
                danfse.Base_Calculo = FormatHelper.Valor(_nfse.Ret_BaseCalculo.ToString(), 2, 2);
                danfse.Base_CalculoDec = _nfse.Ret_BaseCalculo;
            }
            else
            {
                danfse.Base_Calculo = FormatHelper.Valor(_nfse.Base_Calculo.ToString(), 2, 2);
                danfse.Base_CalculoDec = _nfse.Base_Calculo;
            }

            // For municipality code 4204202, when the issuer is a Simples Nacional opter, both the
            // rate and the ISS value are printed as "-".
            var blnSimplesNacional = _nfse.Emi_Cod_MunicipioIBGE == 4204202 && _nfse.Emi_OptanteSimplesNacional.Int() == 1;

            // The returned rate and ISS amount are used only when the returned rate is positive
            // and the ISS incidence code is "D"; otherwise the local values are used.
            if (_nfse.Ret_Aliquota > 0 && _nfse.IncidenciaISSQN.ToUpper() == "D")
            {
                danfse.Aliquota = blnSimplesNacional ? "-" : FormatHelper.Valor(_nfse.Ret_Aliquota.ToString(), 2, 2);
                danfse.Valor_ISSQN = blnSimplesNacional ? "-" : FormatHelper.Valor(_nfse.Ret_ValorIss.ToString(), 2, 2);
            }
            else
            {
                danfse.Aliquota = blnSimplesNacional ? "-" : FormatHelper.Valor(_nfse.AliquotaISS.ToString(), 2, 2);
                danfse.Valor_ISSQN = blnSimplesNacional ? "-" : FormatHelper.Valor(_nfse.ISSQN.ToString(), 2, 2);
            }
            // Parses the already formatted rate back to a decimal and multiplies it by 100, so a
            // stored fraction such as 0.05 is shown as 5.
            if (_nfse.Emi_Cod_MunicipioIBGE == 4314902) // Porto Alegre
                danfse.Aliquota = FormatHelper.Valor((danfse.Aliquota.Decimal() * 100).ToString(), 2, 2);

            danfse.Valor_Bruto = FormatHelper.Valor(_nfse.Valor_Total_Servicos.ToString(), 2, 2);
            danfse.Valor_Liquido = FormatHelper.Valor(_nfse.Valor_Total_Liquido.ToString(), 2, 2);

            // When an incidence municipality code is set, its description starts the text, and the
            // additional message goes on the next line. Otherwise the message stands alone.
            if (_nfse.CodCidadeIBGEIncidenciaISSQN > 0)
                danfse.Outras_Informacoes = $"Município de Incidência: {_nfse.MunicipioIncidenciaISSQN} - {_nfse.EstadoIncidenciaISSQN} | Código IBGE: {_nfse.CodCidadeIBGEIncidenciaISSQN}";

            if (string.IsNullOrEmpty(danfse.Outras_Informacoes))
                danfse.Outras_Informacoes = $"{_nfse.MensagemAdicional}";
            else
                danfse.Outras_Informacoes = $"{danfse.Outras_Informacoes}\n{_nfse.MensagemAdicional}";

            if (_servNfse.Provedor == Provedor.Infisc_1_1)
            {
                danfse.Outras_Informacoes += $"\nChave de Acesso: {_nfse.NumeroNFSe}";
            }

            // ART and construction code are joined with " | ", ART first, and added as one extra
            // line only when at least one of them is present.
            if (!string.IsNullOrWhiteSpace(_nfse.CodigoObra) || !string.IsNullOrWhiteSpace(_nfse.ArtNFSe))
            {
                var comments = new List<string>();
                if (!string.IsNullOrWhiteSpace(_nfse.ArtNFSe))
                    comments.Add("Art: " + _nfse.ArtNFSe);

                if (!string.IsNullOrWhiteSpace(_nfse.CodigoObra))
                    comments.Add("Código da Obra: " + _nfse.CodigoObra);

                danfse.Outras_Informacoes += "\n" + string.Join(" | ", comments);
            }

            // Writing the combined text back lets CarregarDadosItens count every extra-information
            // line when it sizes the blank padding of the items table.
            _nfse.MensagemAdicional = danfse.Outras_Informacoes;

            // For municipality code 4108403 the report also gets a QR code of the prefecture print
            // URL and a Code 128 barcode of the verification code.
            if (_nfse.Emi_Cod_MunicipioIBGE == 4108403)
            {
                danfse.QrCode = QRCodeHelper.GerarQRCode(_servNfse.URLImpressaoNFSEPrefeitura, 440, 0).ToArray();

                Barcode128 codigoBarra = new Barcode128();
                codigoBarra.CodeType = Barcode.CODE128;
                codigoBarra.ChecksumText = true;
                codigoBarra.GenerateChecksum = true;
                codigoBarra.StartStopText = true;
                codigoBarra.Code = _nfse.Codigo_Verificacao;
                // The barcode image is passed through SkiaSharp as PNG bytes, loaded into a
                // System.Drawing Bitmap, and then re-encoded as JPEG like the logos.
                Bitmap bm = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(codigoBarra.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));

                MemoryStream msBarCode = new MemoryStream();
                bm.Save(msBarCode, ImageFormat.Jpeg);
                danfse.CodigoBarra = msBarCode.ToArray();
            }

            return danfse;
        }

        public IList<MV_Danfse_Item> CarregarDadosItens()
        {
            IList<MV_Danfse_Item> listItens = new List<MV_Danfse_Item>();

            CarregarDadosNFSE_Itens(listItens, _nfse.ItensNota, _nfse.MensagemAdicional);

            return listItens;
        }

        /// <summary>
        /// Fills listItens with the invoice items and then adds empty rows, so the items table
        /// takes up a fixed height. It starts from a budget of 14 lines. Each item uses
        /// ceil(description length / 74) lines, with a minimum of 1, plus ceil(length / 120) lines
        /// for each observation line, with a minimum of 1 per line.
        /// </summary>
        public void CarregarDadosNFSE_Itens(IList<MV_Danfse_Item> listItens, IList<CAD_NFSeItem> listItensNota, string MensagemAdicional)
        {
            #region Completar com linhas vazias - Configurar
            int nroLinhas = 14;

            foreach (var item in listItensNota)
            {
                MV_Danfse_Item CarregarDadosNFSE_Iten = new MV_Danfse_Item();

                CarregarDadosNFSE_Iten.Descricao = item.DescricaoItem;
                CarregarDadosNFSE_Iten.ObservacoesNF = item.ObservacoesNF;
                CarregarDadosNFSE_Iten.Quantidade = item.Quantidade;
                CarregarDadosNFSE_Iten.ValorUnitario = item.ValorUnitario;
                CarregarDadosNFSE_Iten.ValorTotal = item.ValorServico;

                listItens.Add(CarregarDadosNFSE_Iten);

                if (!string.IsNullOrEmpty(item.ObservacoesNF))
                {
                    var descObservacoes = item.ObservacoesNF.Split(new[] { "\r\n", "\r", "\n" }, StringSplitOptions.None).ToList();

                    foreach (var linha in descObservacoes)
                    {
                        if (linha.Length <= 120)
                            nroLinhas--;
                        else
                            nroLinhas -= (int)Math.Ceiling(linha.Length / 120.0);
                    }
                }

                if (item.DescricaoItem.Length > 74)
                    nroLinhas -= (int)Math.Ceiling(item.DescricaoItem.Length / 74.0);
                else
                    nroLinhas--;
            }

            // Starts at -9 so that the first nine message lines fit in the fixed footer space.
            // Only lines beyond those nine reduce the item budget, each line counted as
            // ceil(length / 120) with a minimum of 1.
            var nroLinhasMsg = -9;  //Cabeçalho <Msg. Autenticação> <Msg. Adicional>
            var msgAdicional = MensagemAdicional.Split(new[] { "\r\n", "\r", "\n" }, StringSplitOptions.None).ToList();

            foreach (var linha in msgAdicional)
            {
                if (linha.Length <= 120)
                    nroLinhasMsg++;
                else
                    nroLinhasMsg += (int)Math.Ceiling(linha.Length / 120.0);
            }

            if (nroLinhasMsg > 0)
                nroLinhas -= nroLinhasMsg;

            // Padding runs from the current count up to nroLinhas inclusive. For example, two
            // short items with no observations and a three-line message leave nroLinhas at 12, so
            // 11 blank rows are added for 13 rows in total. When the count is already above
            // nroLinhas, no blank rows are added.
            for (int i = listItens.Count; i <= nroLinhas; i++)
            {
                MV_Danfse_Item CarregarDadosNFSE_Iten = new MV_Danfse_Item();

                listItens.Add(CarregarDadosNFSE_Iten);
            }
            #endregion Completar com linhas vazias
        }
    }
}
