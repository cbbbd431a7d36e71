using Evvavex.Util;
using System.Security.Cryptography;
using System.Text;

namespace Jalritor.Integracoes.Bancos.Helpers
{
    /// <summary>
    /// Text as the banks' APIs accept it: without accents and special characters, cut to the
    /// size of the field; and random identifiers (a Pix charge's txid).
    /// </summary>
    public static class TextoHelperBancos
    {
        private const string CaracteresPermitidos = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789";

        /// <summary>
        /// Accents are taken off first, so "João" gives "Joao"; other special characters become
        /// spaces; then the text is cut to tamanho characters from inicio.
        /// </summary>
        public static string RemoveCaracteresEspeciaisSubstring(string texto, int inicio, int tamanho)
        {
            if (string.IsNullOrEmpty(texto))
                return string.Empty;

            texto = TextoHelper.RemoveCaracteresEspeciais(TextoHelper.RemoveAcentos(texto));
            return TextoHelper.Substring(texto, inicio, tamanho);
        }

        /// <summary>
        /// tamanho letters and digits drawn at random (as a Pix txid, 26 to 35 of them).
        /// </summary>
        public static string GerarStringAleatorio(int tamanho)
        {
            byte[] bytes = new byte[tamanho];
            using (var gerador = RandomNumberGenerator.Create())
                gerador.GetBytes(bytes);

            StringBuilder retorno = new StringBuilder(tamanho);
            foreach (byte b in bytes)
                retorno.Append(CaracteresPermitidos[b % CaracteresPermitidos.Length]);
            return retorno.ToString();
        }
    }
}
