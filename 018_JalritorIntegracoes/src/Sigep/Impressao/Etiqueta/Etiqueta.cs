/*
 * Turns a list of MV_Etiqueta labels into a ReportViewer bound to the label report definition in
 * Rec_Etiqueta.Etiqueta. For each label, GerarImpressao draws a UCC Code 128 barcode of
 * NumeroEtiqueta, another of the digits of CEPCliente, and a DataMatrix whose fixed-layout text
 * RetornaConteudoDataMatrix builds. Each of these images is stored on the label as Base64 PNG
 * text. A lookup on the service code adds a symbol image as raw PNG bytes. The labels are changed
 * in place and then bound as the report's "MV_Etiqueta" data source, and the caller renders the
 * returned viewer.
 */
using iTextSharp.text;
using iTextSharp.text.pdf;
using Microsoft.Reporting.WebForms;
using Jalritor.Integracoes.Sigep.Impressao.Etiqueta.ModelView;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace Jalritor.Integracoes.Sigep.Impressao.Etiqueta
{
    public class Etiqueta
    {
        /// <summary>
        /// Fills CodigoBarraNumeroEtiqueta, CodigoBarraCEPCliente, CodigoDataMatrix and
        /// SimboloEncaminhamento on each label, then hands all labels to a single report. An empty
        /// input list gives a viewer whose data source has no rows.
        /// </summary>
        public ReportViewer GerarImpressao(List<MV_Etiqueta> etiquetas)
        {
            // Holds the same label objects in input order, so the items in the caller's list also
            // carry the generated images after the call.
            List<MV_Etiqueta> lista = new List<MV_Etiqueta>();

            foreach (MV_Etiqueta etiqueta in etiquetas)
            {
                #region Gera o código de barra do número da etiqueta
                Barcode128 codigoBarraCEP128NumeroEtiqueta = new Barcode128();
                // Uses UCC Code 128 with a generated checksum, with ChecksumText and StartStopText
                // also set. The CEP barcode below uses the same settings.
                codigoBarraCEP128NumeroEtiqueta.CodeType = Barcode.CODE128_UCC;
                codigoBarraCEP128NumeroEtiqueta.ChecksumText = true;
                codigoBarraCEP128NumeroEtiqueta.GenerateChecksum = true;
                codigoBarraCEP128NumeroEtiqueta.StartStopText = true;
                codigoBarraCEP128NumeroEtiqueta.Code = etiqueta.NumeroEtiqueta;
                // The drawing is encoded as PNG at quality 100 through SkiaSharp, read back into a
                // Bitmap and saved again as PNG. The other two images follow the same path.
                Bitmap imageCodigoBarraCEP128NumeroEtiqueta = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(codigoBarraCEP128NumeroEtiqueta.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));
                MemoryStream msBarcodeNumeroEtiqueta = new MemoryStream();
                imageCodigoBarraCEP128NumeroEtiqueta.Save(msBarcodeNumeroEtiqueta, ImageFormat.Png);
                byte[] ImageCodigoBarraCEP128NumeroEtiqueta = msBarcodeNumeroEtiqueta.ToArray();
                etiqueta.CodigoBarraNumeroEtiqueta = Convert.ToBase64String(ImageCodigoBarraCEP128NumeroEtiqueta);
                #endregion

                #region Gera o código de barra do CEP do cliente
                Barcode128 codigoBarraCEP128CEPCliente = new Barcode128();
                codigoBarraCEP128CEPCliente.CodeType = Barcode.CODE128_UCC;
                codigoBarraCEP128CEPCliente.ChecksumText = true;
                codigoBarraCEP128CEPCliente.GenerateChecksum = true;
                codigoBarraCEP128CEPCliente.StartStopText = true;
                // Only the digits of the CEP are encoded, so "01310-100" becomes "01310100".
                codigoBarraCEP128CEPCliente.Code = Evvavex.Util.TextoHelper.SomenteNumeros(etiqueta.CEPCliente);
                Bitmap imageCodigoBarraCEP128CEPCliente = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(codigoBarraCEP128CEPCliente.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));
                MemoryStream msBarcodeCEPCliente = new MemoryStream();
                imageCodigoBarraCEP128CEPCliente.Save(msBarcodeCEPCliente, ImageFormat.Png);
                byte[] ImageCodigoBarraCEP128CEPCliente = msBarcodeCEPCliente.ToArray();
                etiqueta.CodigoBarraCEPCliente = Convert.ToBase64String(ImageCodigoBarraCEP128CEPCliente);
                #endregion

                #region Gera o código de barra DataMatrix
                BarcodeDatamatrix codigoBarraDataMatrix = new BarcodeDatamatrix();
                // The DataMatrix encodes the fixed-layout text built from this label's fields.
                codigoBarraDataMatrix.Generate(RetornaConteudoDataMatrix(etiqueta));

                Bitmap imageCodigoBarraDataMatrix = new Bitmap(new MemoryStream(SkiaSharp.SKImage.FromBitmap(codigoBarraDataMatrix.CreateDrawingImage(Color.Black, Color.White)).Encode(SkiaSharp.SKEncodedImageFormat.Png, 100).ToArray()));
                MemoryStream msBarcodeDataMatrix = new MemoryStream();
                imageCodigoBarraDataMatrix.Save(msBarcodeDataMatrix, ImageFormat.Png);
                byte[] ImageCodigoBarraDataMatrix = msBarcodeDataMatrix.ToArray();
                etiqueta.CodigoDataMatrix = Convert.ToBase64String(ImageCodigoBarraDataMatrix);
                #endregion

                #region Seta os símbolos ao lado do código de barramento
                System.Drawing.Image img = null;
                // The service code selects one of three symbol images from Rec_Etiqueta by exact
                // text match, so "4014" without its leading zero falls through to default and gets
                // no image.
                switch (etiqueta.CodigoServico)
                {
                    case "40169":
                    case "40215":
                    case "40290":
                        img = new Bitmap(Rec_Etiqueta.SEDEX_Hoje_10_12);
                        break;
                    case "04014":
                    case "04138":
                    case "04146":
                    case "04154":
                    case "04162":
                    case "04170":
                    case "04278":
                    case "04316":
                    case "04537":
                    case "04553":
                    case "40550":
                        img = new Bitmap(Rec_Etiqueta.SEDEX);
                        break;
                    case "41203":
                    case "04677":
                    case "04669":
                    case "04367":
                    case "04812":
                    case "04383":
                    case "04596":
                    case "04618":
                    case "04693":
                    case "04227":
                    case "04510":
                        img = new Bitmap(Rec_Etiqueta.PAC);
                        break;
                    default: break;
                }
                MemoryStream msSimboloEncaminhamento = new MemoryStream();
                if (img != null)
                    img.Save(msSimboloEncaminhamento, ImageFormat.Png);
                // When no case matched, nothing is written to the stream and the label gets a
                // zero-length array instead of null.
                etiqueta.SimboloEncaminhamento = msSimboloEncaminhamento.ToArray();
                #endregion

                lista.Add(etiqueta);
            }

            ReportViewer rv = new ReportViewer();
            // External images are enabled and the definition is read from the
            // Rec_Etiqueta.Etiqueta bytes before any data source is set.
            rv.LocalReport.EnableExternalImages = true;
            Stream rec_Etiqueta = new MemoryStream(Rec_Etiqueta.Etiqueta);
            rv.LocalReport.LoadReportDefinition(rec_Etiqueta);

            rv.LocalReport.DataSources.Clear();
            // "MV_Etiqueta" has to match the dataset name that the report definition expects.
            rv.LocalReport.DataSources.Add(new ReportDataSource("MV_Etiqueta", lista));
            rv.LocalReport.Refresh();

            return rv;
        }

        /// <summary>
        /// Gera o conteúdo do DataMatrix
        /// </summary>
        private string RetornaConteudoDataMatrix(MV_Etiqueta etiqueta)
        {
            // Builds the text in a fixed order: CEPCliente, CEPEmpresa, a check digit, the label
            // number, service letters, card number, service code, address number and complement,
            // declared value, and then constant fillers. Fields taken with Substring alone are not
            // padded, so each input needs at least its field width for later fields to keep their
            // positions.
            string CodigoDataMatrix = string.Empty;
            CodigoDataMatrix = Evvavex.Util.TextoHelper.Substring(Evvavex.Util.TextoHelper.SomenteNumeros(etiqueta.CEPCliente), 0, 8);
            CodigoDataMatrix += "00000"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados

            CodigoDataMatrix += Evvavex.Util.TextoHelper.Substring(Evvavex.Util.TextoHelper.SomenteNumeros(etiqueta.CEPEmpresa), 0, 8);
            CodigoDataMatrix += "00000"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados

            // The check digit is the distance from the sum of every CEPCliente digit up to the
            // next multiple of 10. For "01310100" the sum is 6, it rounds up to 10, and the digit
            // is 4. A sum of 30 is already a multiple and gives 0, so the result is always a
            // single digit.
            int Soma_DigitoVerificador = Evvavex.Util.TextoHelper.SomenteNumeros(etiqueta.CEPCliente).ToString().Sum(x => x - '0');
            int DigitoVerificador_CEPCliente = 0;

            if (Soma_DigitoVerificador % 10 == 0) { DigitoVerificador_CEPCliente = Soma_DigitoVerificador; }
            else { DigitoVerificador_CEPCliente = Soma_DigitoVerificador - (Soma_DigitoVerificador % 10) + 10; }

            int DigitoVerificador_CEPCliente_Result = DigitoVerificador_CEPCliente - Soma_DigitoVerificador;

            CodigoDataMatrix += DigitoVerificador_CEPCliente_Result.ToString();//dígito verificador calculado pelo CEP do cliente
            CodigoDataMatrix += "51"; // Códigos de correção de erro de leitura, gerado automaticamente pelo Sortner

            CodigoDataMatrix += Evvavex.Util.TextoHelper.Substring(etiqueta.NumeroEtiqueta, 0, 13);

            string Servico = string.Empty;
            // Letters are appended in the order MP, AR, VD and padded with '0' to eight
            // characters. AvisoRecebimento alone gives "AR000000", all three give "MPARVD00", and
            // none gives "00000000".
            if (etiqueta.MaoPropria == true) { Servico = "MP"; }
            if (etiqueta.AvisoRecebimento == true) { Servico += "AR"; }
            if (etiqueta.ValorDeclarado > 0) { Servico += "VD"; }

            Servico = Servico.PadRight(8, '0');
            CodigoDataMatrix += Servico;

            // Appends the first 10 characters of NumeroCartaoPostagem, then the first 5 of
            // CodigoServico.
            CodigoDataMatrix += Evvavex.Util.TextoHelper.Substring(etiqueta.NumeroCartaoPostagem, 0, 10);
            CodigoDataMatrix += Evvavex.Util.TextoHelper.Substring(etiqueta.CodigoServico, 0, 5);
            CodigoDataMatrix += "00"; // Códigos alocados para controle de sortner, ainda não estão sendo utilizados

            // Each value is cut to its width, then padded with spaces, so the fields after it keep
            // their positions.
            CodigoDataMatrix += Evvavex.Util.TextoHelper.Substring(etiqueta.NumeroEnderecoCliente.ToString(), 0, 5).PadRight(5, ' ');
            CodigoDataMatrix += Evvavex.Util.TextoHelper.Substring(etiqueta.ComplementoEnderecoCliente, 0, 20).PadRight(20, ' ');

            // Takes the integer that ConversorHelper.Int returns for ValorDeclarado and left-pads
            // it with zeros to five characters, so 150 becomes "00150".
            CodigoDataMatrix += Evvavex.Util.ConversorHelper.Int(etiqueta.ValorDeclarado).ToString().PadLeft(5, '0');

            CodigoDataMatrix += "000000000000"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados
            CodigoDataMatrix += "-00.000000"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados
            CodigoDataMatrix += "-00.000000"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados
            CodigoDataMatrix += "|"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados
            CodigoDataMatrix += "000000000000000000000000000000"; //Códigos alocados para controle de sortner, ainda não estão sendo utilizados

            return CodigoDataMatrix;
        }
    }
}
