/*
 * Signs a PDF with an X509 certificate and builds a readable signature caption. SignBytes reads
 * the PDF and opens a signature stamper in append mode. It converts the Windows-built certificate
 * chain into BouncyCastle certificates and writes a detached CMS signature with SHA-256 into a new
 * memory stream. GetDigitalSignature joins the subject's values with the current local time. A
 * location helper pulls the L, S and C values out of a subject string.
 */
using iTextSharp.text.pdf;
using iTextSharp.text.pdf.security;
using Org.BouncyCastle.X509;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using DotNetUtilities = Org.BouncyCastle.Security.DotNetUtilities;
using X509Certificate = Org.BouncyCastle.X509.X509Certificate;

namespace Evvavex.DigitalSignature.X509Certificates
{
    public class DigitalSignature
    {
        public static string GetDigitalSignature(X509Certificate2 certificado)
        {
            var distinguished_name = GetCertificateAuthorData(certificado.Subject);
            // DateTime.Now.ToString() gives local time in the current culture's format, so the
            // caption text differs between machines.
            var dataAssinatura = DateTime.Now.ToString();
            return "Assinado digitalmente por: " + distinguished_name + Environment.NewLine + "Data: " + dataAssinatura;
        }

        public static MemoryStream SignBytes(MemoryStream memoryStream, X509Certificate2 certificado)
        {
            // ToArray copies the whole buffer whatever the stream's position, so all of the
            // content is signed.
            return SignBytes(memoryStream.ToArray(), certificado);
        }

        public static MemoryStream SignBytes(byte[] bytes, X509Certificate2 certificado)
        {
            try
            {
                using (MemoryStream output = new MemoryStream()) 
                {
                    using (PdfReader reader = new PdfReader(bytes))
                    {
                        // '\0' keeps the reader's PDF version, a null temp file keeps signing in
                        // memory, and true appends, so the existing content and any earlier
                        // signatures stay intact.
                        using (PdfStamper stamper = PdfStamper.CreateSignature(reader, output, '\0', null, true))
                        {
                            IList<X509Certificate> chain = GetCertificateChain(certificado);
                            PdfSignatureAppearance pdfSignatureAppearance = stamper.SignatureAppearance;
                            X509Certificate2Signature februarySignature = new X509Certificate2Signature(certificado, "SHA-256");
                            // The nulls skip CRLs, OCSP and a timestamp, and a size of 0 leaves
                            // iText to estimate the space reserved for the signature.
                            MakeSignature.SignDetached(pdfSignatureAppearance, februarySignature, chain, null, null, null, 0, CryptoStandard.Cms);
                        }
                    }
                    // This runs only after the stamper's using block has closed it, which is when
                    // the signature is written into output.
                    return new MemoryStream(output.ToArray());
                }
            }
            catch (Exception ex)
            {
                // The original exception is kept as the inner exception, with its message copied.
                throw new Exception(ex.Message, ex);
            }
        }

        private static IList<X509Certificate> GetCertificateChain(X509Certificate2 certificado)
        {
            IList<X509Certificate> chain = new List<X509Certificate>();
            X509Chain x509Chain = new X509Chain();
            x509Chain.Build(certificado);
            // ChainElements runs from the signing certificate toward the root, and the list keeps
            // that order.
            foreach (X509ChainElement certificate in x509Chain.ChainElements)
            {
                chain.Add(DotNetUtilities.FromX509Certificate(certificate.Certificate));
            }
            return chain;
        }

        private static string GetCertificateLocation(string dadosCertificado)
        {
            // The added comma ends the last field. For example, "L=Porto, C=PT" gives L "Porto"
            // and C "PT".
            dadosCertificado += ",";
            string L = string.Empty;
            string S = string.Empty;
            string C = string.Empty;

            var indice = dadosCertificado.IndexOf("L=", 0);
            var indiceVirgula = dadosCertificado.IndexOf(",", indice + 1);

            if (indice != -1 && indiceVirgula != -1)
            {
                L = dadosCertificado.Substring(indice + 2, indiceVirgula - indice - 2);
            }

            indice = dadosCertificado.IndexOf("S=", 0);
            indiceVirgula = dadosCertificado.IndexOf(",", indice + 1);

            if (indice != -1 && indiceVirgula != -1)
            {
                S = dadosCertificado.Substring(indice + 2, indiceVirgula - indice - 2);
            }

            indice = dadosCertificado.IndexOf("C=", 0);
            indiceVirgula = dadosCertificado.IndexOf(",", indice + 1);

            if (indice != -1 && indiceVirgula != -1)
            {
                C = dadosCertificado.Substring(indice + 2, indiceVirgula - indice - 2);
            }

            string result = (L != string.Empty ? L + " - " : string.Empty) +
                            (S != string.Empty ? S + " - " : string.Empty) +
                            (C != string.Empty ? C + " - " : string.Empty);

            // This cuts the final " - ", so "Porto - PT - " becomes "Porto - PT". It needs at
            // least one field to have been found, or the length is negative and Substring throws.
            return result.Substring(0, result.Length - 3);
        }

        private static string GetCertificateAuthorData(string dadosCertificado)
        {
            // This splits on every comma, including commas inside quoted values.
            var valores = dadosCertificado.Split(',').ToList();
            // Each subject part keeps only the text after its first '='. For example, "CN=Ana,
            // O=X" becomes "Ana" and "X". A part with no '=', the rest of a quoted value cut at
            // its comma, is kept trimmed.
            var valoresFormatados = valores.Select(x => x.Contains("=") ? x.Split('=').ToList()[1] : x.Trim()).ToList();
            return string.Join(", ", valoresFormatados);
        }
    }
}
