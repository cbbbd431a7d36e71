using System.Security.Cryptography;
using System.Text;

namespace Evvavex.Cryptography.Md5
{
    public static class Md5Helper
    {
        /// <summary>
        /// The MD5 hash of the text's UTF-8 bytes as 32 lower-case hex digits.
        /// </summary>
        public static string GenerateHash(string texto)
        {
            using (var md5 = MD5.Create())
            {
                byte[] hash = md5.ComputeHash(Encoding.UTF8.GetBytes(texto ?? string.Empty));
                var resultado = new StringBuilder(hash.Length * 2);
                foreach (byte b in hash)
                    resultado.Append(b.ToString("x2"));
                return resultado.ToString();
            }
        }
    }
}
