/*
 * Creates RSA key material and PKCS#10 and PKCS#12 output with BouncyCastle, through static
 * methods that share no state. GenerateKeyPair_RSA or GetKeypair produces a key pair, and
 * GenerateCertRequest_CSR signs a PEM certificate request with that pair. The PEM helpers move
 * keys to and from text. CreatePfxFile joins a certificate, as PEM or raw bytes, with a private
 * key in a PKCS#12 blob.
 */
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.OpenSsl;
using Org.BouncyCastle.Security;
using System;
using System.IO;
using Org.BouncyCastle.Asn1.X509;
using System.Collections.Generic;
using System.Linq;
using Org.BouncyCastle.Asn1;
using Org.BouncyCastle.Pkcs;
using Org.BouncyCastle.Asn1.Pkcs;
using System.Text;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.X509;

namespace Evvavex.Cryptography.BouncyCastle
{


    public class CryptoHelper
    {
        public static string GenerateCertRequest_CSR(AsymmetricCipherKeyPair keyPair, string pais, string estado,
            string cidade, string nomeComum, string email,
            string organizacao, string nomeUnidadeOrganizacional)
        {
            // A field that is null or empty is skipped, so it never appears in the subject. If
            // every field is empty, the subject has no attributes. Each branch adds a distinct
            // OID, so no key can be added twice.
            Dictionary<DerObjectIdentifier, string> attrs =
                      new Dictionary<DerObjectIdentifier, string>();

            if (!string.IsNullOrEmpty(pais))
                attrs.Add(X509Name.C, pais);

            if (!string.IsNullOrEmpty(estado))
                attrs.Add(X509Name.ST, estado);

            if (!string.IsNullOrEmpty(cidade))
                attrs.Add(X509Name.L, cidade);

            if (!string.IsNullOrEmpty(organizacao))
                attrs.Add(X509Name.O, organizacao);

            if (!string.IsNullOrEmpty(nomeUnidadeOrganizacional))
                attrs.Add(X509Name.OU, nomeUnidadeOrganizacional);

            if (!string.IsNullOrEmpty(nomeComum))
                attrs.Add(X509Name.CN, nomeComum);

            if (!string.IsNullOrEmpty(email))
                attrs.Add(X509Name.EmailAddress, email);

            // The ordering list is the dictionary keys reversed. When enumeration follows
            // insertion order and all seven fields are given, the subject lists E, CN, OU, O, L,
            // ST, C.
            X509Name subject = new X509Name(attrs.Keys.Reverse().ToList(), attrs);

            // The null argument means the request carries no extra attributes. The signature
            // factory holds the private key that signs the request.
            Pkcs10CertificationRequest kpGen = new Pkcs10CertificationRequest(
                new Asn1SignatureFactory("SHA256withRSA", keyPair.Private),
                subject, keyPair.Public, null);

            StringBuilder csr = new StringBuilder();
            PemWriter pw = new PemWriter(new StringWriter(csr));
            pw.WriteObject(kpGen);
            // Flushing pushes the buffered PEM text into the StringBuilder before ToString reads
            // it.
            pw.Writer.Flush();
            return csr.ToString();
        }



        public static AsymmetricCipherKeyPair GenerateKeyPair_RSA()
        {

            RsaKeyPairGenerator rsaKeyPairGenerator = new RsaKeyPairGenerator();
            // The key has a 2048-bit modulus, drawn from a fresh SecureRandom on each call.
            KeyGenerationParameters param = new KeyGenerationParameters(new SecureRandom(), 2048);
            rsaKeyPairGenerator.Init(param);
            return rsaKeyPairGenerator.GenerateKeyPair();
        }


        /// <summary>
        /// Writes whichever single key is passed, public or private, as PEM text.
        /// </summary>
        public static string ConvertKeyPairToString(AsymmetricKeyParameter key)
        {
            StringBuilder private_key = new StringBuilder();
            PemWriter private_key_writer = new PemWriter(new StringWriter(private_key));
            private_key_writer.WriteObject(key);
            private_key_writer.Writer.Flush();
            return private_key.ToString();
        }

        /// <summary>
        /// ReadObject must yield an AsymmetricCipherKeyPair; any other object type makes the cast
        /// throw. Empty input reads null, and taking .Private or .Public from null then throws.
        /// </summary>
        public static AsymmetricKeyParameter ConvertStringToKeyPair(string pemEncodedKey, bool privateKey = true)
        {
            using (StringReader parser = new StringReader(pemEncodedKey))
            {
                var pr = new PemReader(parser);

                var key = pr.ReadObject();
                AsymmetricKeyParameter keyParameter;
                if (privateKey)
                {
                    keyParameter = ((AsymmetricCipherKeyPair)key).Private;
                }
                else
                {
                    keyParameter = ((AsymmetricCipherKeyPair)key).Public;
                }
                return keyParameter;
            }

        }

        /// <summary>
        /// Returns the object read when it is itself a key parameter; a PEM block that reads as a
        /// pair fails the cast. Empty input returns null.
        /// </summary>
        public static AsymmetricKeyParameter ConvertStringToPrivateKey(string pemEncodedKey)
        {
            using (StringReader parser = new StringReader(pemEncodedKey))
            {
                var pr = new PemReader(parser);

                var key = pr.ReadObject();
                return (AsymmetricKeyParameter)(key);
            }

        }


        public static AsymmetricCipherKeyPair ConvertKeysToAsymmetricCipherKeyPair(string pemEncodedKey)
        {
            // The same PEM text is parsed twice, once for each half of the pair.
            var privateKeyConvertiedToAsymmetricKeyParameter = (ConvertStringToKeyPair(pemEncodedKey));
            var pubblicKeyConvertiedToAsymmetricKeyParameter = (ConvertStringToKeyPair(pemEncodedKey, false));
            
            // The AsymmetricCipherKeyPair constructor takes the public key first.
            return new AsymmetricCipherKeyPair(pubblicKeyConvertiedToAsymmetricKeyParameter, 
                privateKeyConvertiedToAsymmetricKeyParameter);
        }


        // https://stackoverflow.com/questions/56189843/how-to-create-pfx-bnk-3-kry-without-password-using-html-request-received-in#answer-57084609
        public static byte[] CreatePfxFile(byte[] certificadoBytes, AsymmetricKeyParameter privateKey)
        {


            // convert string to stream
            X509Certificate cert;
            // The certificate bytes are first tried as UTF-8 PEM text when they start as PEM does
            // ("-----"); otherwise, or when no PEM object is found, the bytes are parsed directly.
            using (StringReader parser = new StringReader(Encoding.UTF8.GetString(certificadoBytes)))
            {
                var pr = new PemReader(parser);

                // Only the first character is checked. If that PEM object is not a certificate,
                // the cast throws instead of reaching the raw-byte path.
                var certPem = parser.Peek() == '-' ? (X509Certificate)pr.ReadObject() : null;
                cert = certPem;
            }
            if (cert == null)
                cert = new X509Certificate(certificadoBytes);

            var certificateEntry = new X509CertificateEntry(cert);
           var nomeProprietario = cert.SubjectDN.ToString();

            var converted = PrivateKeyInfoFactory.CreatePrivateKeyInfo(privateKey);
            var derEncodedPrivateKey = converted.ToAsn1Object().GetEncoded();

            var builder = new Pkcs12StoreBuilder();
            builder.SetUseDerEncoding(true);


            var pfxFromBouncy = builder.Build();
            // The certificate becomes a one-entry chain under the alias "privateKey". Nothing here
            // checks that it matches the key.
            pfxFromBouncy.SetKeyEntry("privateKey", new AsymmetricKeyEntry(privateKey), new[] { certificateEntry });

            byte[] pfxBytes = null;
            var password = string.Empty;
            using (var stream = new MemoryStream())
            {
                // The empty password becomes an empty char array for Save.
                pfxFromBouncy.Save(stream, password.ToCharArray(), new SecureRandom());
                pfxBytes = stream.ToArray();
            }


            // Rewrites the saved bytes so that every ASN.1 length is definite.
            return Org.BouncyCastle.Pkcs.Pkcs12Utilities.ConvertToDefiniteLength(pfxBytes);
        }

        /// <summary>
        /// DotNetUtilities reads the private parameters, so the RSA object must allow them to be
        /// exported.
        /// </summary>
        public static AsymmetricCipherKeyPair GetKeypair(System.Security.Cryptography.RSA rsa)
        {
            return DotNetUtilities.GetKeyPair(rsa);
        }
    }


}
