// Member of TAB_Empresas that the reports (Relatorios/) read; the map leaves it to EF's conventions (a
// column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Empresas
    {
        public string InscricaoEstadual { get; set; }
    }
}
