/*
 * Builds the QR code content for a CTe and renders it as an image. CalcularValorQRCode joins the
 * URL from WebServiceURL_4_00.URLQRCode with the chCTe and tpAmb query parameters. When
 * Ide_TipoEmissao is 2, it also appends a sign parameter: the access key signed with the
 * certificate's RSA private key over SHA-1 and Base64-encoded. GerarQRCode encodes that text with
 * error-correction level M into a bitmap and returns it as a JPEG stream.
 * RetornaCaminhoImagemQRCode saves that image as a BMP next to the executing assembly and returns
 * the file path.
 */
using iTextSharp.text.pdf.qrcode;
using Jalritor.CT_e.Entidade;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace Jalritor.CT_e.UtilCTe
{
    public class QRCodeHelper
    {
        public QRCodeHelper()
        {

        }

        public string RetornaCaminhoImagemQRCode(CTe entCte, X509Certificate2 certificado)
        {
            MemoryStream memoryStream = GerarQRCode(entCte, certificado);
            string location = Assembly.GetExecutingAssembly().Location;
            location = Path.GetDirectoryName(location);
            // The file name is built from the access key, so a later call for the same CTe targets
            // the same file in the assembly's directory.
            string pathArquivoQrCode = string.Format("{0}\\QrCode_{1}.bmp", location, entCte.Ide_ChaveAcessoCTe);
            var bmp = Image.FromStream(memoryStream);
            bmp.Save(pathArquivoQrCode, ImageFormat.Bmp);
            return pathArquivoQrCode;
        }

        public MemoryStream GerarQRCode(CTe entCte, X509Certificate2 certificado)
        {
            string strQrCode = CalcularValorQRCode(entCte, certificado);

            if (!string.IsNullOrEmpty(strQrCode))
            {
                QRCodeWriter objQr = new QRCodeWriter();
                Dictionary<EncodeHintType, object> dicionarioCorrecaoErro = new Dictionary<EncodeHintType, object>();
                // 280 by 280 is the requested size. The bitmap then takes the width and height
                // that the returned matrix reports.
                dicionarioCorrecaoErro.Add(EncodeHintType.ERROR_CORRECTION, ErrorCorrectionLevel.M);

                ByteMatrix ByteMatrixReturn = objQr.Encode(strQrCode, 280, 280, dicionarioCorrecaoErro);
                sbyte[][] sbytes = ByteMatrixReturn.GetArray();

                Bitmap objBitmap = new Bitmap(ByteMatrixReturn.GetWidth(), ByteMatrixReturn.GetHeight());

                using (Graphics graphics = Graphics.FromImage(objBitmap))
                {
                    // The canvas starts white. The loop then paints each matrix cell as one pixel:
                    // black where the value is 0, white otherwise.
                    graphics.Clear(Color.White);
                }

                for (int i = 0; i <= sbytes.Length - 1; i++)
                {
                    for (int j = 0; j <= sbytes[i].Length - 1; j++)
                    {
                        if (sbytes[j][i] == 0)
                        {
                            using (Graphics graphics = Graphics.FromImage(objBitmap))
                            {
                                graphics.FillRectangle(Brushes.Black, i, j, 1, 1);
                            }
                        }
                        else
                        {
                            using (Graphics graphics = Graphics.FromImage(objBitmap))
                            {
                                graphics.FillRectangle(Brushes.White, i, j, 1, 1);
                            }
                        }
                    }
                }

                MemoryStream memoryStream = new MemoryStream();
                // The caller receives this stream and is responsible for disposing it.
                objBitmap.Save(memoryStream, ImageFormat.Jpeg);

                return memoryStream;
            }
            else
                return null;
        }

        public string CalcularValorQRCode(CTe entCte, X509Certificate2 certificado)
        {
            string strQrCode = string.Empty;
            string strChave = string.Empty;
            string strSign = string.Empty;
            string hashQRCode = string.Empty;

            string chaveDeAcesso = entCte.Ide_ChaveAcessoCTe;
            int tipoAmbiente = entCte.Ide_Ambiente;
            string urlQRCode = WebServiceURL_4_00.URLQRCode(entCte);

            // Only emission type 2 adds the sign parameter. For example, a type-1 CTe in
            // environment 2 yields URL?chCTe=<key>&tpAmb=2 with nothing after it.
            if (entCte.Ide_TipoEmissao == 2)
            {
                hashQRCode = AssinaturaRSASHA1(chaveDeAcesso, certificado);
                strQrCode = string.Format("{0}{1}", urlQRCode, "?");
                strChave = string.Format("{0}{1}{2}{3}", "chCTe=", chaveDeAcesso, "&tpAmb=", tipoAmbiente);
                strSign = string.Format("{0}{1}", "&sign=", hashQRCode);
            }
            else
            {
                strQrCode = string.Format("{0}{1}", urlQRCode, "?");
                strChave = string.Format("{0}{1}{2}{3}", "chCTe=", chaveDeAcesso, "&tpAmb=", tipoAmbiente);
                strSign = string.Empty;
            }

            return string.Format("{0}{1}{2}", strQrCode, strChave, strSign);
        }

        private string ConverterParaSHA1(string valor)
        {
            // Returns the Base64 text of the SHA-1 digest of the UTF-8 bytes: 28 characters for
            // the 20-byte hash.
            var ue = new UTF8Encoding();
            byte[] bytes = ue.GetBytes(valor);

            var sha1 = new SHA1CryptoServiceProvider();

            byte[] hashBytes = sha1.ComputeHash(bytes);
            return Convert.ToBase64String(hashBytes);
        }

        public string AssinaturaRSASHA1(string mdfeID, X509Certificate2 certificado)
        {
            // The UTF-8 bytes of the given string are hashed and signed, and the raw signature
            // bytes are Base64-encoded.
            return Convert.ToBase64String(CreateSignaturePKCS1(certificado, Encoding.UTF8.GetBytes(mdfeID)));
        }

        private byte[] CreateSignaturePKCS1(X509Certificate2 certificado, byte[] Value)
        {
            // The cast requires the private key to be an RSACryptoServiceProvider; a key of
            // another type throws InvalidCastException here.
            RSACryptoServiceProvider rsa = (RSACryptoServiceProvider)certificado.PrivateKey;
            RSAPKCS1SignatureFormatter RSAFormatter = new RSAPKCS1SignatureFormatter(rsa);
            SHA1CryptoServiceProvider sha = new SHA1CryptoServiceProvider();
            byte[] Signature = null;

            // The value is hashed here with SHA-1, and the formatter is told the same algorithm.
            // It therefore signs this 20-byte digest as given rather than hashing again.
            Signature = sha.ComputeHash(Value);
            RSAFormatter.SetHashAlgorithm("SHA1");             //Algoritmo utilizado [RFC 3275 4.1]
            return RSAFormatter.CreateSignature(Signature);
        }

    }
}
