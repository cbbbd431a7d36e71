// Members of TAB_ConfiguradorGeral that the customer portal's sell-out stock API and the store
// integrations' product listing read; the map leaves them to EF's conventions (a column of the same
// name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        /// <summary>
        /// Period of the customers' stock follow-up shown in the customer portal.
        /// </summary>
        public DateTime? DataInicialAcompanhamentoEstoquePortalCliente { get; set; }
        public DateTime? DataFinalAcompanhamentoEstoquePortalCliente { get; set; }

        /// <summary>
        /// Whether the products' stock is kept per grade (line and column) variant.
        /// </summary>
        public bool? UsarControleGrade { get; set; }
    }
}
