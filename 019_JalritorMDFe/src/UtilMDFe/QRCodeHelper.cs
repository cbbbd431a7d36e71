/*
 * Builds the QR code for an MDF-e. CalcularValorQRCode composes the text from the URL given by
 * WebServiceURL.URLQRCode plus the access key and environment. It appends an RSA/SHA-1 signature
 * of the key only when the emission type is offline contingency. GerarQRCode encodes that text at
 * 280x280 with iTextSharp's QRCodeWriter, paints it on a bitmap and returns a JPEG stream.
 * RetornaCaminhoImagemQRCode reloads that stream and saves it as a BMP next to the executing
 * assembly. The certificate is used only on the contingency path.
 */
using iTextSharp.text.pdf.qrcode;
using Jalritor.MDF_e.Entidade;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Text;

namespace Jalritor.MDF_e.UtilMDFe
{
    public class QRCodeHelper
    {
        public QRCodeHelper()
        {
        }

        /// <summary>
        /// Returns the BMP path, not the image. The name is QrCode_ plus the access key, so a
        /// second call for the same key overwrites the earlier file. A null stream from
        /// GerarQRCode, returned when the QR text is empty, is not checked here.
        /// </summary>
        public string RetornaCaminhoImagemQRCode(MDFe entMdfe, X509Certificate2 certificado)
        {

            MemoryStream ms;
            string caminhoExecultavel;
            string pathQrcodeMdfe;
            Image image;

            ms = this.GerarQRCode(entMdfe, certificado);

            caminhoExecultavel = Assembly.GetExecutingAssembly().Location;

            // Location is the assembly's file path; GetDirectoryName strips the file name so the
            // image is written into that folder.
            caminhoExecultavel = Path.GetDirectoryName(caminhoExecultavel);

            pathQrcodeMdfe = string.Format("{0}\\QrCode_{1}.bmp", caminhoExecultavel, entMdfe.Ide_ChaveAcessoMDFe);

            // GerarQRCode leaves the stream positioned at its end after saving, so it must be
            // rewound or Image.FromStream would find no data.
            ms.Position = 0;

            image = Image.FromStream(ms);

            image.Save(pathQrcodeMdfe, ImageFormat.Bmp);

            return pathQrcodeMdfe;
        }

        public MemoryStream GerarQRCode(MDFe entMdfe, X509Certificate2 certificado)
        {
            var valorHash = CalcularValorQRCode(entMdfe, certificado);

            if (!string.IsNullOrEmpty(valorHash))
            {
                QRCodeWriter qrw = new QRCodeWriter();

                var hintMap = new Dictionary<EncodeHintType, object>();
                // Error-correction level M is the only hint passed to the encoder.
                hintMap.Add(EncodeHintType.ERROR_CORRECTION, ErrorCorrectionLevel.M);

                // The requested 280x280 size is a target; the bitmap below takes its real size
                // from byteMatrix.
                var byteMatrix = qrw.Encode(valorHash, 280, 280, hintMap);

                var array = byteMatrix.GetArray();

                System.Drawing.Bitmap img = new Bitmap(byteMatrix.GetWidth(), byteMatrix.GetHeight());

                Graphics gfx = Graphics.FromImage(img);

                gfx.Clear(Color.White);

                for (int i = 0; i <= array.Length - 1; i++)
                {
                    for (int j = 0; j <= array[i].Length - 1; j++)
                    {
                        // Each matrix cell becomes one pixel: a cell holding 0 is drawn black and
                        // any other value white. i is the x coordinate and j the y coordinate, and
                        // the array is read as [j][i].
                        if (array[j][i] == 0)
                        {
                            gfx.FillRectangle(Brushes.Black, i, j, 1, 1);
                        }
                        else
                        {
                            gfx.FillRectangle(Brushes.White, i, j, 1, 1);
                        }
                    }
                }

                var memoryStream = new MemoryStream();

                // Saved as JPEG, and the stream is returned positioned at its end, so callers must
                // rewind it before reading.
                img.Save(memoryStream, ImageFormat.Jpeg);

                return memoryStream;
            }
            else
                return null;
        }

        public string CalcularValorQRCode(MDFe entMdfe, X509Certificate2 certificado)
        {
            string url = string.Empty;
            string parametros = string.Empty;
            string parametroExtra = string.Empty;
            string assinaturaRSA = string.Empty;

            string chave = entMdfe.Ide_ChaveAcessoMDFe;
            int tpAmb = entMdfe.Ide_Ambiente;

            //descobrir a URL
            string urlqrcode = WebServiceURL.URLQRCode(entMdfe);

            // Only offline contingency adds the sign parameter. With key K and tpAmb 2, the normal
            // text is "{urlqrcode}?chMDFe=K&tpAmb=2", and the contingency text adds "&sign="
            // followed by the Base64 signature.
            if (entMdfe.Ide_TipoEmissao == TipoEmissao.CONTINGENCIA_OFF_LINE)
            {
                ///Qr code modo offline
                assinaturaRSA = AssinaturaRSASHA1(chave, certificado);
                url = $"{urlqrcode }?";

                //Parâmetros começando em ? e separados por &
                parametros = "chMDFe=" + chave + "&tpAmb=" + tpAmb ;
                parametroExtra = "&sign=" + assinaturaRSA;
            }
            else
            {
                url = $"{urlqrcode}?";
                parametros = $"chMDFe=" + chave + "&tpAmb=" + tpAmb;
                parametroExtra = string.Empty;
            }
            return $"{url}{parametros}{parametroExtra}";
        }

        private string ConverterParaSHA1(string valor)
        {
            UTF8Encoding codificacaoUTF8 = new UTF8Encoding();
            byte[] bytePreenchido = codificacaoUTF8.GetBytes(valor);
            SHA1CryptoServiceProvider cryptoTransformSHA1 = new SHA1CryptoServiceProvider();
            byte[] hash = cryptoTransformSHA1.ComputeHash(bytePreenchido);
            return Convert.ToBase64String(hash);
        }

        /// <summary>
        /// Signs the UTF-8 bytes of the given string, which CalcularValorQRCode passes as the
        /// access key, and returns the signature as Base64.
        /// </summary>
        public string AssinaturaRSASHA1(string mdfeID, X509Certificate2 certificado)
        {
            return Convert.ToBase64String(this.CreateSignaturePKCS1(certificado, Encoding.UTF8.GetBytes(mdfeID)));
        }

        private byte[] CreateSignaturePKCS1(X509Certificate2 certificado, byte[] Value)
        {
            // The cast requires the certificate's private key to be an RSACryptoServiceProvider;
            // any other key type throws InvalidCastException.
            RSACryptoServiceProvider key = (RSACryptoServiceProvider)certificado.PrivateKey;
            RSAPKCS1SignatureFormatter signatureFormatter = new RSAPKCS1SignatureFormatter(key);
            SHA1CryptoServiceProvider hash = new SHA1CryptoServiceProvider();
            byte[] hashedValue = null;

            hashedValue = hash.ComputeHash(Value);

            // The hash is computed with SHA-1 and the formatter is told "SHA1", so the algorithm
            // identifier in the PKCS#1 signature matches the digest. The two must change together.
            signatureFormatter.SetHashAlgorithm("SHA1");
            return signatureFormatter.CreateSignature(hashedValue);
        }
    }
}
