// Members of TAB_Cidades that the cities API (synchronised by change date) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Cidades
    {
        public DateTime? DataUltimaAlteracao { get; set; }
    }
}
