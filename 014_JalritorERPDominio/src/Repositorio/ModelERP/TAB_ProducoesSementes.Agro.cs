// Members of TAB_ProducoesSementes that the seed production report (Relatorios/ProducoesSementes) reads and filters by;
// the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProducoesSementes
    {
        /// <summary>When the production was created (the report's period filter).</summary>
        public DateTime? DataCriacao { get; set; }
    }
}
