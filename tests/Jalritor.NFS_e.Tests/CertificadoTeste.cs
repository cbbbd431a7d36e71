/*
 * Each call generates a new key pair and certificate, so certificates from two calls do not verify
 * each other's signatures. The BouncyCastle objects become a .NET X509Certificate2 through a
 * PKCS#12 round trip, which keeps the private key usable by .NET signing code.
 */
using System;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.X509;

namespace Jalritor.NFS_e.Tests
{
    /// <summary>A test company certificate made on the spot (self-signed RSA 2048 with its key).</summary>
    internal static class CertificadoTeste
    {
        public static X509Certificate2 Certificado()
        {
            var random = new SecureRandom();
            var geradorChaves = new RsaKeyPairGenerator();
            geradorChaves.Init(new KeyGenerationParameters(random, 2048));
            var chaves = geradorChaves.GenerateKeyPair();

            var nome = new X509Name("CN=PRESTADORA TESTE LTDA:61099008000141");
            var gerador = new X509V3CertificateGenerator();
            // A random 120-bit prime gives a positive serial number.
            gerador.SetSerialNumber(BigInteger.ProbablePrime(120, random));
            gerador.SetIssuerDN(nome);
            gerador.SetSubjectDN(nome);
            gerador.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            // Valid from a day ago for one year, so clock differences do not make it
            // not-yet-valid.
            gerador.SetNotAfter(DateTime.UtcNow.AddYears(1));
            gerador.SetPublicKey(chaves.Public);
            // Signed with its own private key, matching issuer and subject being the same name.
            var certificado = gerador.Generate(new Asn1SignatureFactory("SHA256WITHRSA", chaves.Private, random));

            var pfx = new Pkcs12StoreBuilder().Build();
            pfx.SetKeyEntry("teste", new AsymmetricKeyEntry(chaves.Private), new[] { new X509CertificateEntry(certificado) });
            using (var bytes = new MemoryStream())
            {
                pfx.Save(bytes, "teste".ToCharArray(), random);
                // The same password saves and loads the store; Exportable lets the private key be
                // exported again from the loaded certificate.
                return new X509Certificate2(bytes.ToArray(), "teste", X509KeyStorageFlags.Exportable);
            }
        }
    }
}
