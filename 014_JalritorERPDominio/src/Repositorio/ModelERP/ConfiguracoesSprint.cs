using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// A sprint as the task and activity rules hand it on (read from crm.TAB_ConfiguracoesSprint):
    /// its key and the dates that bound it. Not a table of its own.
    /// </summary>
    public class ConfiguracoesSprint
    {
        public int Cod { get; set; }
        public DateTime DataInicio { get; set; }
        public DateTime DataFim { get; set; }
    }
}
