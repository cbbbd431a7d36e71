/*
 * Holds one expedition load for one order. MontaJsonPedidosExpedicoes turns it into a cargas
 * entry, using DataExpedicao when DataSaidaExpedicao is null.
 */
using System;

namespace Jalritor.Integracoes.Fusion.Entidades
{
    public class Carga
    {
        #region "Propriedades"

        public int CodExpedicao { get; set; }
        public long NumeroPedido { get; set; }
        public int CodEmpresasExpedicao { get; set; }
        public DateTime? DataSaidaExpedicao { get; set; }
        public DateTime? DataExpedicao { get; set; }

        #endregion "Propriedades"
    }
}
