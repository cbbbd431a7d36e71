// Members of TAB_ClientesOcorrencias that the mobile API (a customer's alerts and open occurrences) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesOcorrencias
    {
        public TipoOcorrencia? Tipo { get; set; }
        public bool? Finalizado { get; set; }
        public string Texto { get; set; }
    }
}
