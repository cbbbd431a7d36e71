using System;

namespace Jalritor.Util
{
    /// <summary>
    /// Tokens that identify one transaction between the web screens and the till.
    /// </summary>
    public static class TokenHelper
    {
        /// <summary>
        /// A new token, unique to this transaction: 32 hex digits.
        /// </summary>
        public static string GerarToken()
        {
            return Guid.NewGuid().ToString("N");
        }
    }
}
