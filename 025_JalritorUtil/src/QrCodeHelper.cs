/*
 * Turns text into a QR code image: GerarQRCode encodes it, paints each matrix cell as one pixel on
 * a white bitmap and returns JPEG bytes, which RetornaCaminhoImagemQRCode rewinds, reloads and
 * writes to a file as BMP.
 */
using iTextSharp.text.pdf.qrcode;
using System;
using System.Collections.Generic;
using System.IO;

namespace Jalritor.Util
{
    public static class QRCodeHelper
    {
        /// <summary>
        /// Returns null when texto is null or empty. The stream is left positioned at its end after
        /// saving. margem is the width of the light border around the code, in cells.
        /// </summary>
        public static MemoryStream GerarQRCode(string texto, int tamanho = 180, int margem = 4)
        {
            if (!string.IsNullOrEmpty(texto))
            {
                QRCodeWriter escritor = new QRCodeWriter();
                // Encoder hints: error-correction level M and the caller's margin in cells.
                Dictionary<EncodeHintType, Object> hintMap = new Dictionary<EncodeHintType, Object>();
                hintMap.Add(EncodeHintType.ERROR_CORRECTION, ErrorCorrectionLevel.M);
                hintMap.Add(EncodeHintType.MARGIN, margem);

                var byteMatrix = escritor.Encode(texto, tamanho, tamanho, hintMap);

                var matrix = byteMatrix.GetArray();
                var imagem = new System.Drawing.Bitmap(byteMatrix.GetWidth(), byteMatrix.GetHeight());
                var grafico = System.Drawing.Graphics.FromImage(imagem);
                grafico.Clear(System.Drawing.Color.White);

                // Each matrix entry becomes one 1×1 pixel, so the bitmap matches the matrix size;
                // entry matrix[coluna][linha] is drawn at x = linha, y = coluna.
                for (int linha = 0; linha <= matrix.Length - 1; linha++)
                {
                    for (int coluna = 0; coluna <= matrix[linha].Length - 1; coluna++)
                    {
                        if (matrix[coluna][linha] == 0)
                        {
                            grafico.FillRectangle(System.Drawing.Brushes.Black, linha, coluna, 1, 1);
                        }
                        else
                        {
                            grafico.FillRectangle(System.Drawing.Brushes.White, linha, coluna, 1, 1);
                        }
                    }
                }

                // The caller owns this stream and must dispose it.
                MemoryStream imageStream = new MemoryStream();
                imagem.Save(imageStream, System.Drawing.Imaging.ImageFormat.Jpeg);

                return imageStream;
            }

            return null;
        }

        #region retorna str
        public static string RetornaCaminhoImagemQRCode(string texto, string pathQRCode, int tamanho = 180)
        {
            // The default margin of 4 applies here. A null or empty texto makes GerarQRCode return
            // null, so the next line then throws.
            MemoryStream memoryFormat = GerarQRCode(texto, tamanho);
            // Rewinding is required because saving left the stream at its end, where
            // Image.FromStream would find no data.
            memoryFormat.Position = 0;
            System.Drawing.Image img = System.Drawing.Image.FromStream(memoryFormat);
            img.Save(pathQRCode, System.Drawing.Imaging.ImageFormat.Bmp);

            return pathQRCode;
        }
        #endregion
    }
}
