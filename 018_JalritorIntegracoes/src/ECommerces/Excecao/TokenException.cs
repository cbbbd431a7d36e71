using System;

namespace Jalritor.Integracoes.ECommerces.Excecao
{
    /// <summary>
    /// The platform's access token is missing, expired or refused: the caller offers to generate
    /// a new token instead of showing a business error.
    /// </summary>
    public class TokenException : Exception
    {
        public TokenException(string message) : base(message)
        {
        }

        public TokenException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
