/*
 * Maps TAB_ProdutosUnidades to the table of the same name with Cod as primary key; nothing else is
 * configured.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosUnidadesMap : EntityTypeConfiguration<TAB_ProdutosUnidades>
    {
        public TAB_ProdutosUnidadesMap()
        {
            ToTable("TAB_ProdutosUnidades");
            HasKey(s => s.Cod);
        }
    }
}
