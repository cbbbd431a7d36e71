/*
 * Builds an RS256-signed JSON Web Token as header.payload.signature, each part base64url without
 * padding, signed with the private key that Boleto.ExportPrivateKeyPFX pulls from the configured
 * PFX. Building the payload also stores its jti and a -03:00 timestamp in
 * configuracao.Autenticacao, which Boleto.MontarParameterHeader later sends as the nonce and
 * timestamp headers. Building a new token therefore changes those headers for every later boleto
 * request made with the same Autenticacao.
 */
using Evvavex.Serialization.Json;
using Jalritor.Integracoes.Bancos.Bradesco.Model;
using Jalritor.Integracoes.Bancos.Entidades;
using System;
using System.Security.Cryptography;
using System.Text;
using Org.BouncyCastle.OpenSsl;
using System.IO;

namespace Jalritor.Integracoes.Bancos.Bradesco
{
    public class JsonWebSignature
    {
        public Configuracao configuracao { get; private set; }

        public JsonWebSignature(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        /// <summary>
        /// Header and payload are each built once and used both in the signed string and in the
        /// returned token, so the signed bytes are exactly the ones returned.
        /// </summary>
        public string GerarJSONWebSignature()
        {
            string strHeader64 = GerarHeader();
            string strPayload64 = GerarPayload();
            string strEncodedData = strHeader64 + "." + strPayload64;

            SHA256 sha256 = System.Security.Cryptography.SHA256.Create();
            var privateKey = Boleto.ExportPrivateKeyPFX(configuracao.CertificadoBytes, configuracao.SenhaCertificado);

            PemReader pemReader = new PemReader(new StringReader(privateKey));
            Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters privateKeyParams = (Org.BouncyCastle.Crypto.Parameters.RsaPrivateCrtKeyParameters)pemReader.ReadObject();

            RSAParameters rsaParameters = Org.BouncyCastle.Security.DotNetUtilities.ToRSAParameters(privateKeyParams);

            RSACryptoServiceProvider rsaProvider = new RSACryptoServiceProvider();
            rsaProvider.ImportParameters(rsaParameters);

            var hash = sha256.ComputeHash(Encoding.UTF8.GetBytes(strEncodedData));
            var signatureBytes = rsaProvider.SignHash(hash, CryptoConfig.MapNameToOID("SHA256"));

            var signatureBase64 = Convert.ToBase64String(signatureBytes);

            signatureBase64 = signatureBase64.Replace("=", "").Replace("+", "-").Replace("/", "_");

            string Token = strHeader64 + "." + strPayload64 + "." + signatureBase64;

            return Token;
        }

        public string GerarJSONWebToken(string json)
        {            
            // All spaces and line breaks are removed before encoding, including any inside string
            // values.
            json = json.Replace(" ", "").Replace("\n", "").Replace("\r", "");

            byte[] _bytes = Encoding.UTF8.GetBytes(json);
            string b64 = Convert.ToBase64String(_bytes);

            b64 = b64.Replace("=", "").Replace("+", "-").Replace("/", "_");

            return b64;
        }

        public string GerarHeader()
        {
            HeaderJWT Header = new HeaderJWT();
            Header.alg = "RS256";
            Header.typ = "JWT";

            var json = JsonHelper.SerializeObject(Header);

            string headerB64 = GerarJSONWebToken(json);

            return headerB64;
        }

        private string GerarPayload()
        {
            PayloadJWT Payload = new PayloadJWT();

            DateTimeOffset dtOffset = DateTimeOffset.UtcNow;
            // aud replaces every "v1.2" in URLAPIOAuth with "v1.1" and appends "/token".
            Payload.aud = configuracao.URLAPIOAuth.Replace("v1.2", "v1.1") + "/token";
            Payload.sub = configuracao.DeveloperApplicationKey;
            // iat and exp are Unix seconds one hour apart; jti is iat with three zeros appended,
            // the same instant in milliseconds, so two tokens built in the same second share a
            // jti.
            Payload.iat = dtOffset.ToUnixTimeSeconds().ToString();
            Payload.exp = dtOffset.AddHours(1).ToUnixTimeSeconds().ToString();
            Payload.jti = Payload.iat + "000";
            Payload.ver = "1.1";

            configuracao.Autenticacao.Jti = Payload.jti;
            // The clock time is converted to -03:00 and labelled with that offset.
            configuracao.Autenticacao.Timestamp = dtOffset.ToOffset(TimeSpan.FromHours(-3)).ToString("yyyy-MM-ddTHH:mm:ss") + "-03:00";

            var json = JsonHelper.SerializeObject(Payload);

            string payloadB64 = GerarJSONWebToken(json);

            return payloadB64;
        }
    }
}
