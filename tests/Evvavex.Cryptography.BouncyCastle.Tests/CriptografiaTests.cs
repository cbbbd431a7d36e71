/*
 * Checks the cryptography helpers against fixed expectations. AesHelper tokens must match, byte
 * for byte, those made by MOD_Modulo in the assembly of AtualizacaoDataBase.RealizaAtualizacao,
 * which is reached by reflection. A generated RSA pair must yield a PEM certificate request and
 * survive a round trip through its string form. CreatePfxFile must produce a PFX that opens with
 * an empty password and keeps the private key.
 */
using System.Security.Cryptography.X509Certificates;
using Evvavex.Cryptography.Aes;
using Evvavex.Cryptography.BouncyCastle;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.X509;
using Xunit;

namespace Evvavex.Cryptography.BouncyCastle.Tests
{
    public class CriptografiaTests
    {
        /// <summary>
        /// AesHelper encrypts as 001's MOD_Modulo (EncryptText_AES), which reads it back.
        /// </summary>
        [Fact]
        public void AesComoO001()
        {
            // Passing true makes GetType throw when the type is missing instead of returning null.
            var modulo = typeof(AtualizacaoDataBase.RealizaAtualizacao).Assembly.GetType("AtualizacaoDataBase.MOD_Modulo", true);
            string token = AesHelper.EncryptText("T#usuario#senha#31/12/2024 10:00:00");

            // Comparing two separate encryptions for equality requires AesHelper to give the same
            // token for the same text every time.
            Assert.Equal(modulo.GetMethod("EncryptText_AES").Invoke(null, new object[] { "T#usuario#senha#31/12/2024 10:00:00" }), token);
            Assert.Equal("T#usuario#senha#31/12/2024 10:00:00", modulo.GetMethod("DecryptText_AES").Invoke(null, new object[] { token }));
        }

        [Fact]
        public void PedidoDeCertificadoEmPem()
        {
            var par = CryptoHelper.GenerateKeyPair_RSA();
            string csr = CryptoHelper.GenerateCertRequest_CSR(par, "BR", "RS", "Porto Alegre", "Empresa", null, null, null);

            Assert.StartsWith("-----BEGIN CERTIFICATE REQUEST-----", csr);
            // Only the private key is turned into text, and the pair rebuilt from it must carry
            // the original public key.
            Assert.Equal(par.Public, CryptoHelper.ConvertKeysToAsymmetricCipherKeyPair(CryptoHelper.ConvertKeyPairToString(par.Private)).Public);
        }

        [Fact]
        public void PfxSemSenhaComAChave()
        {
            var par = CryptoHelper.GenerateKeyPair_RSA();
            var gerador = new X509V3CertificateGenerator();
            gerador.SetSerialNumber(BigInteger.One);
            gerador.SetIssuerDN(new X509Name("CN=Teste"));
            gerador.SetSubjectDN(new X509Name("CN=Teste"));
            gerador.SetNotBefore(System.DateTime.UtcNow.AddDays(-1));
            gerador.SetNotAfter(System.DateTime.UtcNow.AddDays(1));
            gerador.SetPublicKey(par.Public);
            var certificado = gerador.Generate(new Asn1SignatureFactory("SHA256withRSA", par.Private));

            byte[] pfx = CryptoHelper.CreatePfxFile(certificado.GetEncoded(), par.Private);

            // An empty password opens the PFX, and HasPrivateKey shows the key was packed with the
            // certificate.
            var carregado = new X509Certificate2(pfx, string.Empty);
            Assert.True(carregado.HasPrivateKey);
            Assert.Equal("CN=Teste", carregado.Subject);
        }
    }
}
