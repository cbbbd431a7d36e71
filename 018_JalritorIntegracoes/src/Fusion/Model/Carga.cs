/*
 * Holds a load's fields as strings plus entregas_carga, which links orders to the load. The
 * constructor starts that list empty, so callers can add entries without a null check.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Fusion.Model
{
    class Carga
    {
        public Carga()
        {
            entregas_carga = new List<EntregasCarga>();
        }

        public string codigo_erp { get; set; }

        public string dt_saida { get; set; }
        public string codmotorista { get; set; }
        public string codveiculo { get; set; }

        public string destino { get; set; }

        public string codfilialsaida { get; set; }

        public List<EntregasCarga> entregas_carga { get; set; }
    }
}
