// Members of TAB_TelefonesTipos that the mobile API's phone types read; the map leaves them to EF's
// conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_TelefonesTipos
    {
        public string Descricao { get; set; }
    }
}
