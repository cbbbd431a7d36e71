// Members of TAB_ClientesVisitasImagens that the mobile API's visits read, written from those users;
// the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesVisitasImagens
    {
        public string Legenda { get; set; }
        public string NomeArquivo { get; set; }
        public DateTime? DataRegistro { get; set; }
    }
}
