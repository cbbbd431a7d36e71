/*
 * Groups deliveries and loads in one object. The constructor starts both lists empty, so callers
 * can add items without null checks.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Fusion.Model
{
    partial class PedidoExpedicao
    {
        public PedidoExpedicao()
        {
            entrega = new List<Entrega>();
            cargas = new List<Carga>();
        }

        public List<Entrega> entrega { get; set; }
        public List<Carga> cargas { get; set; }
    }

    
}
