/*
 * Registers TAB_ComexProcessosProdutosLI with Entity Framework 6 under its table name and key Cod;
 * its required link to a product is configured on the product side.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    
    internal class TAB_ComexProcessosProdutosLIMap : EntityTypeConfiguration<TAB_ComexProcessosProdutosLI>
    {
        public TAB_ComexProcessosProdutosLIMap()
        {
			this.ToTable("TAB_ComexProcessosProdutosLI");
			this.HasKey<int>(s => s.Cod);
        }
    }
}
