/*
 * Result of sending one sale: its document id, whether it was integrated, a message and title
 * codes.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    public class VendasRetorno
    {
        public int IdDocumento { get; set; }
        public bool Integrado { get; set; }
        public string Mensagem { get; set; }
        public List<int> CodigosTitulos { get; set; }
    }
}
