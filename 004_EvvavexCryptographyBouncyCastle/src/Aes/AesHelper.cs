using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Evvavex.Cryptography.Aes
{
    /// <summary>
    /// Encrypts text that the programs keep or hand on (API tokens, stored passwords) with
    /// AES-256 in CBC mode under the library's key. The result is Base64 text holding a fresh
    /// random IV followed by the cipher text, so the same text encrypts differently each time.
    /// </summary>
    public static class AesHelper
    {
        private static readonly byte[] Chave = CriarChave();

        private static byte[] CriarChave()
        {
            using (var derivacao = new Rfc2898DeriveBytes("Evvavex.Cryptography.Aes.AesHelper", Encoding.UTF8.GetBytes("Evvavex.Cryptography"), 10000))
                return derivacao.GetBytes(32);
        }

        public static string EncryptText(string texto)
        {
            using (var aes = System.Security.Cryptography.Aes.Create())
            {
                aes.Key = Chave;
                aes.GenerateIV();
                using (var saida = new MemoryStream())
                {
                    saida.Write(aes.IV, 0, aes.IV.Length);
                    using (var cripto = new CryptoStream(saida, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        byte[] bytes = Encoding.UTF8.GetBytes(texto ?? string.Empty);
                        cripto.Write(bytes, 0, bytes.Length);
                    }
                    return Convert.ToBase64String(saida.ToArray());
                }
            }
        }

        /// <summary>
        /// The text EncryptText made. Text that is not Base64, or was not encrypted under this
        /// key, throws (FormatException or CryptographicException).
        /// </summary>
        public static string DecryptText(string textoCriptografado)
        {
            byte[] dados = Convert.FromBase64String(textoCriptografado);
            using (var aes = System.Security.Cryptography.Aes.Create())
            {
                byte[] iv = new byte[aes.BlockSize / 8];
                if (dados.Length <= iv.Length)
                    throw new CryptographicException("Texto criptografado inválido.");
                Buffer.BlockCopy(dados, 0, iv, 0, iv.Length);
                aes.Key = Chave;
                aes.IV = iv;
                using (var decifrador = aes.CreateDecryptor())
                {
                    byte[] texto = decifrador.TransformFinalBlock(dados, iv.Length, dados.Length - iv.Length);
                    return Encoding.UTF8.GetString(texto);
                }
            }
        }
    }
}
