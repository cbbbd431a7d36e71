using System;
using System.Text;

namespace Evvavex.Cryptography.Base64
{
    public static class Base64Helper
    {
        /// <summary>
        /// The text's bytes (UTF-8 unless an encoding is given) as Base64, as HTTP Basic
        /// authentication wants "user:password".
        /// </summary>
        public static string Base64Encode(string texto, Encoding encoding = null)
        {
            return Convert.ToBase64String((encoding ?? Encoding.UTF8).GetBytes(texto ?? string.Empty));
        }
    }
}
