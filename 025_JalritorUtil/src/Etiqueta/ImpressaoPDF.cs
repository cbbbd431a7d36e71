/*
 * Draws label content onto an iTextSharp PdfContentByte. Text goes out as text operations, while
 * barcodes, QR codes and raw images become Image objects that are rotated, placed at an absolute
 * position and added to the same content byte. Text coordinates and barcode and QR sizes arrive in
 * millimetres and are converted to points inside the methods. Barcode, QR and image positions are
 * passed through unchanged as points. CompletouPagina lets a caller decide when the labels placed
 * so far fill a page.
 */
using iTextSharp.text;
using iTextSharp.text.pdf;
using System.Drawing;
using Image = iTextSharp.text.Image;

namespace Jalritor.Util.Etiqueta
{
    class ImpressaoPDF
    {
        //Linha Já completou PAgina
        internal bool CompletouPagina(int etiquetaAtual, int quantidadeEtiquetasPorPagina)
        {
            // The quotient equals its integer value only when etiquetaAtual is a multiple of the
            // per-page count, e.g. 12 and 6 give 2 and return true, while 13 and 6 give 2.1666...,
            // which no integer equals, so false.
            decimal resultado = ConversorHelper.Decimal(etiquetaAtual) / ConversorHelper.Decimal(quantidadeEtiquetasPorPagina);

            return (resultado == ConversorHelper.Int(resultado));
        }

        internal void DesenhaString(PdfContentByte contentByte, string frase, string fonte, int tamanhoFonte, decimal x, decimal y,int alinhamento, float rotacao)
        {
            // A new non-embedded BaseFont using the Cp1252 encoding is created on every call, so
            // text is encoded with that code page.
            contentByte.SetFontAndSize(BaseFont.CreateFont(fonte, "Cp1252", BaseFont.NOT_EMBEDDED), tamanhoFonte);
            // ShowTextAligned is only valid between BeginText and EndText, so these three calls
            // must stay in this order.
            contentByte.BeginText();
            // x and y are millimetres converted to points here; rotacao is in degrees.
            contentByte.ShowTextAligned(alinhamento, frase, Utilities.MillimetersToPoints((float)x), Utilities.MillimetersToPoints((float)y), rotacao);

            contentByte.EndText();
        }

        internal void DesenhaCodigoBarras(PdfContentByte contentByte, string texto, bool extended, CodigoBarrasTipo codigoBarrasTipo,float x, float y, float codigoBarrasAltura, float rotacao)
        {
            string codigoBarraCompleto;
            Image image;
            switch (codigoBarrasTipo)
            {
                case CodigoBarrasTipo.Code_128:
                    // Code 128 data is left-padded with zeros to at least six characters, e.g.
                    // "123" becomes "000123".
                    codigoBarraCompleto = texto.PadLeft(6, '0');
                    Barcode128 code = new Barcode128();
                    code.Code = codigoBarraCompleto;
                    code.Extended = extended;
                    code.CodeType = Barcode.CODE128;
                    // 2.8346457 is points per millimetre, so codigoBarrasAltura is a height in
                    // millimetres, e.g. 10 gives about 28.3 points.
                    code.BarHeight = 2.8346457F * codigoBarrasAltura;
                    image = code.CreateImageWithBarcode(contentByte, null, null);
                    break;
                case CodigoBarrasTipo.EAN_13:
                    codigoBarraCompleto = texto.PadLeft(13, '0');
                    BarcodeEAN code13 = new BarcodeEAN();
                    code13.CodeType = Barcode.EAN13;
                    code13.Code = codigoBarraCompleto;
                    code13.BarHeight = 2.8346457F * codigoBarrasAltura;
                    image = code13.CreateImageWithBarcode(contentByte, null, null);
                    break;
                case CodigoBarrasTipo.I25:
                case CodigoBarrasTipo.EAN_14:
                    // EAN_14 pads to 14 digits and I25 to 6, and both are rendered as interleaved
                    // 2 of 5 with ChecksumText off, so no generated checksum is shown in the
                    // human-readable text.
                    if (codigoBarrasTipo == CodigoBarrasTipo.EAN_14)
                    {
                        codigoBarraCompleto = texto.PadLeft(14, '0');
                    }
                    else
                    {
                        codigoBarraCompleto = texto.PadLeft(6, '0');
                    }
                    BarcodeInter25 code14 = new BarcodeInter25();
                    code14.ChecksumText = false;
                    code14.Code = codigoBarraCompleto;
                    code14.BarHeight = 2.8346457F * codigoBarrasAltura;
                    image = code14.CreateImageWithBarcode(contentByte, null, null);
                    break;
                default:
                    codigoBarraCompleto = "000000";
                    Barcode128 outro = new Barcode128();
                    // Types without their own case use the text unpadded as Code 128.
                    outro.Code = texto;
                    outro.Extended = extended;
                    outro.CodeType = Barcode.CODE128;
                    outro.BarHeight = 2.8346457F * codigoBarrasAltura;
                    image = outro.CreateImageWithBarcode(contentByte, null, null);
                    break;
            }
            // x and y are used as points without conversion, unlike the millimetre inputs of
            // DesenhaString.
            image.RotationDegrees = rotacao;
            image.SetAbsolutePosition(x, y);
            contentByte.AddImage(image);
        }

        internal void DesenhaQRCode(PdfContentByte contentByte, string texto, float x, float y, int altura, float rotacao)
        {
            // Height in millimetres is turned into points before use, e.g. 20 gives 56.69 before
            // ConversorHelper.Int makes it an integer.
            altura = ConversorHelper.Int(2.834645669291339 * altura);
            Image image;
            // The same value is passed as both width and height, and null supplies no encoding
            // hints.
            BarcodeQRCode barcode = new BarcodeQRCode(texto, altura, altura, null);
            image = barcode.GetImage();
            image.RotationDegrees = rotacao;
            image.SetAbsolutePosition(x, y);
            contentByte.AddImage(image);
        }
        internal void DesenhaImagem(PdfContentByte contentByte, byte[] bytesImagem, float x, float y, Size dimensoesImagem, float rotacao)
        {
            Image imagem = Image.GetInstance(bytesImagem);

            // The Size width and height are applied as absolute points, so the image is stretched
            // to them regardless of its own aspect ratio.
            imagem.ScaleAbsolute(dimensoesImagem.Width, dimensoesImagem.Height);
            imagem.RotationDegrees = rotacao;
            imagem.SetAbsolutePosition(x, y);

            contentByte.AddImage(imagem);

        }
    }
}
