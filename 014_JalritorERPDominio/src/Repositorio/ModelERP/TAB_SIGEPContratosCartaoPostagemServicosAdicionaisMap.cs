/*
 * Entity Framework configuration mapping TAB_SIGEPContratosCartaoPostagemServicosAdicionais to its
 * table, with Cod as the primary key.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_SIGEPContratosCartaoPostagemServicosAdicionaisMap : EntityTypeConfiguration<TAB_SIGEPContratosCartaoPostagemServicosAdicionais>
    {
        public TAB_SIGEPContratosCartaoPostagemServicosAdicionaisMap()
        {
            // The explicit name keeps the table fixed even if the class is renamed.
            this.ToTable("TAB_SIGEPContratosCartaoPostagemServicosAdicionais");
            this.HasKey(s => s.Cod);
        }
    }
}
