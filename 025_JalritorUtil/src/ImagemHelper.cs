using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace Jalritor.Util
{
    /// <summary>
    /// Images: thumbnails of uploaded pictures, colour swatches as inline PNG, and the size of a
    /// picture sent as Base64.
    /// </summary>
    public static class ImagemHelper
    {
        /// <summary>
        /// Saves at caminho a copy of the image, largura pixels wide with its proportions kept,
        /// in the original's format.
        /// </summary>
        public static void GeraThumbnail(Stream imagem, string caminho, int largura)
        {
            if (imagem.CanSeek)
                imagem.Position = 0;

            using (Image original = Image.FromStream(imagem))
            {
                int altura = Math.Max(1, original.Height * largura / original.Width);
                using (var miniatura = new Bitmap(original, largura, altura))
                    miniatura.Save(caminho, new ImageFormat(original.RawFormat.Guid));
            }
        }

        /// <summary>
        /// A largura x altura PNG filled with the colour, as Base64.
        /// </summary>
        public static string GeraImagemBase64(Color cor, int largura, int altura)
        {
            using (var imagem = new Bitmap(largura, altura))
            using (Graphics desenho = Graphics.FromImage(imagem))
            using (var png = new MemoryStream())
            {
                desenho.Clear(cor);
                imagem.Save(png, ImageFormat.Png);
                return Convert.ToBase64String(png.ToArray());
            }
        }

        /// <summary>
        /// Size in megabytes of the picture that the Base64 text holds.
        /// </summary>
        public static decimal RetornaMegaBytesImagemBase64(string base64)
        {
            return (decimal)Convert.FromBase64String(base64).Length / (1024 * 1024);
        }
    }
}
