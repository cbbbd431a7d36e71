/*
 * Maps TAB_ComexDespesasIdentificadoresDespesas, keyed by Cod. Its required link to a parent
 * through CodComexDespesasIdentificadores is configured from the parent side in
 * TAB_ComexDespesasIdentificadoresMap.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{    
    internal class TAB_ComexDespesasIdentificadoresDespesasMap : EntityTypeConfiguration<TAB_ComexDespesasIdentificadoresDespesas>
    {
        public TAB_ComexDespesasIdentificadoresDespesasMap()
        {            
            // table / schema mapping
            this.ToTable("TAB_ComexDespesasIdentificadoresDespesas");
            this.HasKey(s => s.Cod);
        }
    }
}
