// Members of TAB_Empresas that the reports (Relatorios/) read; the map leaves them
// to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        public string InscricaoEstadual { get; set; }
        /// <summary>The company's message on its delivery orders; empty: the general one (MsgOrdemEntrega).</summary>
        public string MensagemOrdemEntrega { get; set; }
    }
}
