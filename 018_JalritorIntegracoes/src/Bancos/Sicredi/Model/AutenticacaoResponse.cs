/*
 * Carries a transaction key together with the moment it expires.
 */
using System;

namespace Jalritor.Integracoes.Bancos.Sicredi.Model
{
    internal class AutenticacaoResponse
    {
        public string chaveTransacao { get; set; }
        public DateTime dataExpiracao { get; set; }
    }
}
