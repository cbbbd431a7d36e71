// Stand-in for the QR code classes of iTextSharp 5 (iTextSharp.text.pdf.qrcode and BarcodeQRCode),
// which the served LGPL port of iTextSharp does not hold. The symbol is encoded by the QRCoder package.
using QRCoder;
using System;
using System.Collections.Generic;

namespace iTextSharp.text.pdf.qrcode
{
    public enum EncodeHintType
    {
        ERROR_CORRECTION,
        CHARACTER_SET,
        /// <summary>Width of the light border in cells (4 when not given).</summary>
        MARGIN
    }

    public enum ErrorCorrectionLevel
    {
        L,
        M,
        Q,
        H
    }

    /// <summary>
    /// A matrix of cells, 0 for a dark cell and -1 (255) for a light one, indexed [y][x].
    /// </summary>
    public class ByteMatrix
    {
        private readonly sbyte[][] bytes;

        public ByteMatrix(int width, int height)
        {
            bytes = new sbyte[height][];
            for (int y = 0; y < height; y++) bytes[y] = new sbyte[width];
        }

        public int GetWidth() { return bytes.Length == 0 ? 0 : bytes[0].Length; }

        public int GetHeight() { return bytes.Length; }

        public sbyte[][] GetArray() { return bytes; }

        public void Set(int x, int y, sbyte valor) { bytes[y][x] = valor; }
    }

    public class QRCodeWriter
    {
        /// <summary>
        /// Encodes the text and scales the symbol (with its light border, four cells unless the MARGIN
        /// hint gives another width) by the largest
        /// whole factor that fits width x height, centred; the matrix is never smaller than the symbol.
        /// </summary>
        public ByteMatrix Encode(string contents, int width, int height, IDictionary<EncodeHintType, object> hints)
        {
            var nivel = QRCodeGenerator.ECCLevel.L;
            object valor;
            if (hints != null && hints.TryGetValue(EncodeHintType.ERROR_CORRECTION, out valor) && valor is ErrorCorrectionLevel)
                nivel = (QRCodeGenerator.ECCLevel)Enum.Parse(typeof(QRCodeGenerator.ECCLevel), valor.ToString());

            using (var gerador = new QRCodeGenerator())
            using (var dados = gerador.CreateQrCode(contents, nivel))
            {
                var modulos = dados.ModuleMatrix;
                // QRCoder's matrix holds a border of four cells; a smaller margin cuts into it.
                int corte = 0;
                if (hints != null && hints.TryGetValue(EncodeHintType.MARGIN, out valor))
                    corte = 4 - Math.Max(0, Math.Min(4, Convert.ToInt32(valor)));
                int lado = modulos.Count - 2 * corte;
                int larguraSaida = Math.Max(width, lado);
                int alturaSaida = Math.Max(height, lado);
                int multiplo = Math.Min(larguraSaida / lado, alturaSaida / lado);
                int esquerda = (larguraSaida - lado * multiplo) / 2;
                int topo = (alturaSaida - lado * multiplo) / 2;

                var matriz = new ByteMatrix(larguraSaida, alturaSaida);
                for (int y = 0; y < alturaSaida; y++)
                    for (int x = 0; x < larguraSaida; x++)
                    {
                        int mx = (x - esquerda) / multiplo, my = (y - topo) / multiplo;
                        bool escuro = x >= esquerda && y >= topo && mx < lado && my < lado && modulos[my + corte][mx + corte];
                        matriz.Set(x, y, escuro ? (sbyte)0 : (sbyte)-1);
                    }
                return matriz;
            }
        }
    }
}

namespace iTextSharp.text.pdf
{
    using iTextSharp.text.pdf.qrcode;

    /// <summary>
    /// A QR code as a PDF image of width x height points (a grey image of one byte a cell).
    /// </summary>
    public class BarcodeQRCode
    {
        private readonly ByteMatrix matriz;

        public BarcodeQRCode(string content, int width, int height, IDictionary<EncodeHintType, object> hints)
        {
            matriz = new QRCodeWriter().Encode(content, width, height, hints);
        }

        public Image GetImage()
        {
            int largura = matriz.GetWidth(), altura = matriz.GetHeight();
            var dados = new byte[largura * altura];
            var celulas = matriz.GetArray();
            for (int y = 0; y < altura; y++)
                for (int x = 0; x < largura; x++)
                    dados[y * largura + x] = (byte)celulas[y][x];
            return Image.GetInstance(largura, altura, 1, 8, dados);
        }
    }

    /// <summary>
    /// The EAN barcode under its iTextSharp 5 name.
    /// </summary>
    public class BarcodeEAN : BarcodeEan
    {
    }
}
