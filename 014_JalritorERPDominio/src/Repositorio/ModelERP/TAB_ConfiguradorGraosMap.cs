/*
 * Registers TAB_ConfiguradorGraos with Entity Framework 6 under its table name, keyed on Cod, with
 * no other mapping.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ConfiguradorGraosMap : EntityTypeConfiguration<TAB_ConfiguradorGraos>
    {
        public TAB_ConfiguradorGraosMap()
        {
			this.ToTable("TAB_ConfiguradorGraos");
			this.HasKey<int>(s => s.Cod);
        }
    }
}
