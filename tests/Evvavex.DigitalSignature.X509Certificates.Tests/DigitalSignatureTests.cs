/*
 * Tests DigitalSignature on a one-paragraph PDF made in memory with iTextSharp and signed with a
 * certificate generated on the fly with Bouncy Castle. The certificate passes through a PKCS#12
 * store so the resulting X509Certificate2 carries its private key, which signing needs. The signed
 * output is read back with PdfReader to count signature fields, verify the signature and compare
 * the signer's thumbprint. GetDigitalSignature is checked for the text it builds from the subject,
 * including a subject whose organisation holds an escaped comma.
 */
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Evvavex.DigitalSignature.X509Certificates;
using iTextSharp.text;
using iTextSharp.text.pdf;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;
using Xunit;

namespace Evvavex.DigitalSignature.X509Certificates.Tests
{
    public class DigitalSignatureTests
    {
        /// <summary>
        /// A self-signed certificate with its RSA key, made for the test.
        /// </summary>
        private static X509Certificate2 CertificadoDeTeste(string titular = "CN=Empresa Teste, L=Recife, C=BR")
        {
            var geradorChaves = new RsaKeyPairGenerator();
            geradorChaves.Init(new KeyGenerationParameters(new SecureRandom(), 2048));
            AsymmetricCipherKeyPair par = geradorChaves.GenerateKeyPair();

            var gerador = new X509V3CertificateGenerator();
            gerador.SetSerialNumber(BigInteger.One);
            // The issuer stays fixed while the subject follows titular, so with another titular
            // the two names differ, though the key still signs its own certificate.
            gerador.SetIssuerDN(new X509Name("CN=Empresa Teste, L=Recife, C=BR"));
            gerador.SetSubjectDN(new X509Name(titular));
            // Validity runs from a day before now to a day after, covering the moment the test
            // runs.
            gerador.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            gerador.SetNotAfter(DateTime.UtcNow.AddDays(1));
            gerador.SetPublicKey(par.Public);
            var certificado = gerador.Generate(new Asn1SignatureFactory("SHA256withRSA", par.Private));

            var store = new Pkcs12StoreBuilder().Build();
            // A certificate built from its encoding alone has no private key; saving key and
            // certificate together as PKCS#12 and loading those bytes attaches the key.
            store.SetKeyEntry("chave", new AsymmetricKeyEntry(par.Private), new[] { new X509CertificateEntry(certificado) });
            using (var pfx = new MemoryStream())
            {
                store.Save(pfx, "senha".ToCharArray(), new SecureRandom());
                return new X509Certificate2(pfx.ToArray(), "senha", X509KeyStorageFlags.Exportable);
            }
        }

        private static byte[] PdfDeTeste()
        {
            using (var saida = new MemoryStream())
            {
                var documento = new Document();
                PdfWriter.GetInstance(documento, saida);
                // Close finishes the PDF. ToArray is read after Close, which works on a
                // MemoryStream whether or not the writer closed it.
                documento.Open();
                documento.Add(new Paragraph("Contrato"));
                documento.Close();
                return saida.ToArray();
            }
        }

        [Fact]
        public void AssinaOPdfComOCertificado()
        {
            var certificado = CertificadoDeTeste();

            byte[] assinado = DigitalSignature.SignBytes(PdfDeTeste(), certificado).ToArray();

            var campos = new PdfReader(assinado).AcroFields;
            var nomes = campos.GetSignatureNames();
            Assert.Single(nomes);
            // Verify checks the signed bytes against the signature, and the thumbprint comparison
            // ties the signature to the test certificate.
            var assinatura = campos.VerifySignature(nomes[0]);
            Assert.True(assinatura.Verify());
            Assert.Equal(certificado.Thumbprint, new X509Certificate2(assinatura.SigningCertificate.GetEncoded()).Thumbprint);
        }

        [Fact]
        public void OPdfAssinadoPodeSerLidoDoStreamDevolvido()
        {
            using (var assinado = DigitalSignature.SignBytes(PdfDeTeste(), CertificadoDeTeste()))
            using (var copia = new MemoryStream())
            {
                // CopyTo reads from the current position, so a PDF arrives only if SignBytes
                // returns the stream positioned at its start.
                assinado.CopyTo(copia);
                Assert.Single(new PdfReader(copia.ToArray()).AcroFields.GetSignatureNames());
            }
        }

        [Fact]
        public void TextoDaAssinatura()
        {
            string texto = DigitalSignature.GetDigitalSignature(CertificadoDeTeste());

            Assert.StartsWith("Assinado digitalmente por: ", texto);
            Assert.Contains("Empresa Teste", texto);
            Assert.Contains(Environment.NewLine + "Data: ", texto);
        }

        [Fact]
        public void TextoDaAssinaturaComVirgulaNoNomeDaEmpresa()
        {
            // The escaped comma keeps "Empresa, Ltda" as one organisation value; the text must
            // still contain both Ana and Ltda.
            string texto = DigitalSignature.GetDigitalSignature(CertificadoDeTeste("CN=Ana, O=Empresa\\, Ltda, C=BR"));

            Assert.StartsWith("Assinado digitalmente por: ", texto);
            Assert.Contains("Ana", texto);
            Assert.Contains("Ltda", texto);
        }
    }
}
