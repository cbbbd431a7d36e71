using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Evvavex.Cryptography.Aes
{
    /// <summary>
    /// Encrypts text that the programs keep or hand on (API tokens, stored passwords, the contracted
    /// plan) with AES-256 in CBC mode under the fixed key and IV of 001's MOD_Modulo
    /// (EncryptText_AES/DecryptText_AES), so the same text always gives the same Base64 text and
    /// what one program encrypts the others read.
    /// </summary>
    public static class AesHelper
    {
        private static readonly byte[] Chave = new byte[32]; // Chave AES (informar)
        private static readonly byte[] Vetor = new byte[16]; // Vetor AES (informar)

        public static string EncryptText(string texto)
        {
            using (var aes = new AesCryptoServiceProvider { Key = Chave, IV = Vetor })
            using (var saida = new MemoryStream())
            {
                using (var cripto = new CryptoStream(saida, aes.CreateEncryptor(), CryptoStreamMode.Write))
                using (var escritor = new StreamWriter(cripto))
                    escritor.Write(texto);
                return Convert.ToBase64String(saida.ToArray());
            }
        }

        /// <summary>
        /// The text EncryptText made; empty or null text comes back unchanged. Text that is not
        /// Base64, or was not encrypted under this key, throws (FormatException or
        /// CryptographicException).
        /// </summary>
        public static string DecryptText(string textoCriptografado)
        {
            if (string.IsNullOrEmpty(textoCriptografado))
                return textoCriptografado;
            using (var aes = new AesCryptoServiceProvider { Key = Chave, IV = Vetor })
            using (var entrada = new MemoryStream(Convert.FromBase64String(textoCriptografado)))
            using (var cripto = new CryptoStream(entrada, aes.CreateDecryptor(), CryptoStreamMode.Read))
            using (var leitor = new StreamReader(cripto))
                return leitor.ReadToEnd();
        }
    }
}
