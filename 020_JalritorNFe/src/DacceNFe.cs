/*
 * Builds the printable correction letter report for an NF-e using the Reporting ReportViewer. The
 * constructor stores the note and correction text, and GerarDacceNFe loads an embedded report
 * definition from Rec_Dacce.Dacce. It binds that report to a one-row data source named "NFe", sets
 * the Layout parameter and refreshes the report. CarregarDadosNFE fills that row from the note,
 * renders the access key as a Code 128 barcode in base64 PNG, and masks the recipient in
 * environment 2.
 */
using Jalritor.NF_e.Dacce;
using Jalritor.NF_e.Dacce.ModelView;
using Jalritor.NF_e.Entidade;
using iTextSharp.text.pdf;
using Microsoft.Reporting.WebForms;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Jalritor.Util;

namespace Jalritor.NF_e
{
    public class DacceNFe
    {
        public NFe Nfe { get; set; }

        public string TextoCorrecao { get; set; }

        public DacceNFe(NFe nfe, string TextoCorrecao)
        {
            Nfe = nfe;
            this.TextoCorrecao = TextoCorrecao;
        }

        public ReportViewer GerarDacceNFe()
        {
            //Gerando o relatório do DACCE
            ReportViewer ReportDacce = GerarDACCE_ReportViewer();

            return ReportDacce;
        }

        private ReportViewer GerarDACCE_ReportViewer()
        {
            //Criando o relatório (DACCE)
            ReportViewer rpt = new ReportViewer();
            rpt.LocalReport.EnableExternalImages = true;

            // The report definition comes from embedded bytes, not from a file on disk.
            Stream streamRtp = new MemoryStream(Rec_Dacce.Dacce);

            rpt.LocalReport.LoadReportDefinition(streamRtp);

            //Limpar lista de relatórios
            rpt.LocalReport.DataSources.Clear();

            //Carregando os dados do DACCE
            IList<MV_Dacce> lstDacce = CarregarDadosDACCE();

            //Passando lista de nfes, para imprimr o Dacce
            rpt.LocalReport.DataSources.Add(new ReportDataSource("NFe", lstDacce));

            //define o layout
            ReportParameter[] parameters = new ReportParameter[1];

            // The report receives the single parameter Layout, always set to "1".
            parameters[0] = new ReportParameter("Layout", "1");

            rpt.LocalReport.SetParameters(parameters);

            //dispara a emissão
            rpt.LocalReport.Refresh();

            return rpt;
        }

        /// <summary>
        /// Returns a list holding exactly one row, because the report data source expects a
        /// collection.
        /// </summary>
        public IList<MV_Dacce> CarregarDadosDACCE()
        {
            IList<MV_Dacce> lstDacce = new List<MV_Dacce>();
            MV_Dacce dacce = CarregarDadosNFE();
            lstDacce.Add(dacce);

            return lstDacce;
        }

        public MV_Dacce CarregarDadosNFE()
        {
            //Dados básicos
            MV_Dacce dacce = new MV_Dacce();

            iTextSharp.text.pdf.Barcode128 code128 = new Barcode128();
            code128.CodeType = iTextSharp.text.pdf.Barcode.CODE128;
            code128.ChecksumText = true;
            // Checksum generation and printed start/stop text are enabled before Code is set to
            // the NF-e access key.
            code128.GenerateChecksum = true;
            code128.StartStopText = true;
            code128.Code = Nfe.Ide_ChaveAcessoNFe;
            // The barcode image is encoded to PNG at quality 100 and loaded into a Bitmap, which
            // is saved again as PNG bytes and base64-encoded for the report field.
            Bitmap bm = new System.Drawing.Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(code128.CreateDrawingImage(System.Drawing.Color.Black, System.Drawing.Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));
            var stream = new MemoryStream();
            bm.Save(stream, ImageFormat.Png);
            Byte[] bytes = stream.ToArray();
            dacce.CodBarra = System.Convert.ToBase64String(bytes);
            dacce.photo = "file://" + Nfe.CaminhoLogoEmpresa;
            dacce.DadosNFe = string.Format("{0} {1}", Nfe.Protocolo, Nfe.DataHoraAutorizacao);
            dacce.ID = Nfe.Ide_ChaveAcessoNFe;
            dacce.NFeProtocolo = Nfe.Protocolo;
            dacce.NFeData = Nfe.DataHoraAutorizacao;
            dacce.dEmi = Nfe.DataHoraAutorizacao.Data();
            dacce.HoraEmissao = string.Format("{0:HH:mm:ss}", Nfe.DataHoraAutorizacao.Data_Null());
            dacce.Correcao = TextoCorrecao;

            #region Emitente da NF-e
            dacce.Serie = Nfe.Ide_Serie.ToString();
            dacce.nNF = Nfe.Ide_NumeroNF.ToString();
            dacce.natOp = Nfe.Ide_NaturezaOperacao;
            // A null CNPJ is replaced on the Nfe itself, so the formatting extension never
            // receives null.
            if (Nfe.Emit_CNPJ == null)
                Nfe.Emit_CNPJ = string.Empty;
            dacce.Emi_CNPJ = Nfe.Emit_CNPJ.CNPJ_CPF();
            dacce.Emi_IE = Nfe.Emit_InscricaoEstadual;
            dacce.Emi_Nome = Nfe.Emit_NomeRazaoSocial;
            dacce.Emi_NomeMun = Nfe.Emit_NomeMunicipio;
            dacce.Emi_UF = Nfe.Emit_SiglaUF;
            dacce.Emi_Cep = Nfe.Emit_CEP.CEP();
            dacce.Emi_Fone = Nfe.Emit_Telefone;
            dacce.Emi_Lgr = Nfe.Emit_Logradouro;
            dacce.Emi_Nro = Nfe.Emit_Numero;
            dacce.Emi_Bairro = Nfe.Emit_Bairro;
            dacce.Emi_IM = Nfe.Emit_InscricaoMunicipal;

            #endregion

            #region Destinatário NF-e
            dacce.Des_Nome = Nfe.Dest_NomeRazaoSocial;
            // CNPJ and CPF are formatted only when present. An empty one becomes an empty string
            // instead of a formatted value.
            dacce.Des_CNPJ = !string.IsNullOrEmpty(Nfe.Dest_CNPJ) ? Nfe.Dest_CNPJ.CNPJ() : string.Empty;
            dacce.Des_CPF = !string.IsNullOrEmpty(Nfe.Dest_CPF) ? Nfe.Dest_CPF.CPF() : string.Empty;
            dacce.Des_IE = Nfe.Dest_InscricaoEstadual;
            // Trim removes the trailing space left by an empty complement, so "Rua A", "10" and ""
            // give "Rua A 10". Spaces inside the string stay.
            dacce.Des_Lgr = string.Format("{0} {1} {2}", Nfe.Dest_Logradouro, Nfe.Dest_Numero, Nfe.Dest_Complemento).Trim();
            dacce.Des_Bairro = Nfe.Dest_Bairro;
            dacce.Des_NomeMun = Nfe.Dest_NomeMunicipio;
            dacce.Des_UF = Nfe.Dest_SiglaUF;
            dacce.Des_CEP = Nfe.Dest_CEP.CEP();
            #endregion

            // In environment 2 the recipient fields set above are overwritten with a fixed CNPJ
            // and a no-fiscal-value name, and the CPF and state registration are cleared.
            if (Nfe.Ide_Ambiente == 2)
            {
                dacce.Des_CNPJ = "00000000000191".CNPJ();
                dacce.Des_CPF = string.Empty;
                dacce.Des_IE = string.Empty;
                dacce.Des_Nome = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL";
            }

            return dacce;
        }
    }
}
