using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;

namespace Evvavex.Cryptography.X509Certificates
{
    public class X509Certificate
    {
        /// <summary>
        /// Loads a certificate with its private key from PFX (PKCS#12) bytes as kept in the
        /// database. Bytes that are missing, not a certificate or locked by another password give
        /// null.
        /// </summary>
        public X509Certificate2 CarregaCertificado(byte[] certificado, string senha = null)
        {
            if (certificado == null || certificado.Length == 0)
                return null;
            try
            {
                return new X509Certificate2(certificado, senha ?? string.Empty, X509KeyStorageFlags.MachineKeySet | X509KeyStorageFlags.PersistKeySet | X509KeyStorageFlags.Exportable);
            }
            catch (CryptographicException)
            {
                return null;
            }
        }
    }
}
