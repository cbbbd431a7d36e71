using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesSprints.Entidades
{
    /// <summary>
    /// A CRM sprint (crm_TAB_ConfiguracoesSprint) as an activity is pointed at it: its code and
    /// the days it runs.
    /// </summary>
    public class ConfiguracoesSprint
    {
        public int Cod { get; set; }
        public DateTime DataInicio { get; set; }
        public DateTime DataFim { get; set; }
    }
}
