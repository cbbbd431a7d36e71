/*
 * JSON payload shape for Fusion's saveCarga. MontaJsonPedidosExpedicoes fills entrega and cargas
 * and leaves clientes null.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Fusion.Model
{
    public partial class PedidoExpedicao
    {
        #region "Propriedades"

        public List<Cliente> clientes { get; set; }

        public List<Entrega> entrega { get; set; }

        public List<Carga> cargas { get; set; }

        #endregion "Propriedades"
    }
}
