/*
 * Registers the Entity Framework mapping for TAB_AssinaturasEletronicasConfiguracoesMensagens:
 * only the table name and Cod as the primary key are set here, and every other column follows
 * convention.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_AssinaturasEletronicasConfiguracoesMensagensMap : EntityTypeConfiguration<TAB_AssinaturasEletronicasConfiguracoesMensagens>
    {
        public TAB_AssinaturasEletronicasConfiguracoesMensagensMap()
        {
            // table / schema mapping
            this.ToTable("TAB_AssinaturasEletronicasConfiguracoesMensagens");
            this.HasKey(s => s.Cod);
        }
    }
}
