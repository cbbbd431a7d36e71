using System;

namespace Jalritor.Integracoes.Bancos.Entidades
{
    /// <summary>
    /// The access a bank's API granted: the token (ChaveTransacao), when it expires, the refresh
    /// token where the bank gives one, and for Bradesco the jti and timestamp of the signed request
    /// the token was asked with (sent again as headers).
    /// </summary>
    public class Autenticacao
    {
        public string ChaveTransacao { get; set; }
        public DateTime? DataExpiracaoChaveTransacao { get; set; }
        public string AtualizacaoChaveTransacao { get; set; }
        public string Jti { get; set; }
        public string Timestamp { get; set; }

        /// <summary>
        /// True while there is a token and its expiry, when given, is still ahead.
        /// </summary>
        public bool ChaveValida => !string.IsNullOrWhiteSpace(ChaveTransacao) && (DataExpiracaoChaveTransacao == null || DataExpiracaoChaveTransacao > DateTime.Now);
    }
}
