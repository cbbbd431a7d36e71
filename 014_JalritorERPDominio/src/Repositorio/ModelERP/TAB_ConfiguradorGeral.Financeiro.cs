// Members of TAB_ConfiguradorGeral that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of
// the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public int? AnaliseIndicadorTitulosVencidosCliente { get; set; }
        public byte? BloquearVendaClientesComTitulosRenegociados { get; set; }
        public int? CodigoCliente { get; set; }
        public byte? ConsiderarPedidosLimiteCredito { get; set; }
        public byte? ConsiderarPreVendasLimiteCredito { get; set; }
        public byte? ControlarLimiteCredito { get; set; }
        public byte? ControlarLimiteCreditoCanal { get; set; }
        public byte? ControlarLimiteCreditoGrupoEconomico { get; set; }
        public int? DiasToleranciaPontualidade { get; set; }
        public string EnderecoExternoSistema { get; set; }
        public byte? HabilitarConferenciaValoresBoletos { get; set; }
        public int? PeriodoAnaliseComprasVendasIndicadoresClientes { get; set; }
    }
}
