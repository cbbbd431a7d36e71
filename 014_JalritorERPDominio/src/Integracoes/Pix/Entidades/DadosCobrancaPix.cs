/*
 * Holds the data for a Pix charge: a brand code, the amount, its Origem and an optional client
 * code.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Enumerados;

namespace Jalritor.ERP.Dominio.Integracoes.Pix.Entidades {
    public class DadosCobrancaPix {

        public int CodBandeira { get; set; }

        public decimal Valor { get; set; }

        public Origem Origem { get; set; }

        public int? CodCliente { get; set; }
    }
}
