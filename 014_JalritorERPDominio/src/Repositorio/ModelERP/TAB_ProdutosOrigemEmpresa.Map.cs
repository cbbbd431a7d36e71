/*
 * Binds the TAB_ProdutosOrigemEmpresa entity to its same-named table for Entity Framework, keyed
 * on Cod.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosOrigemEmpresaMap : EntityTypeConfiguration<TAB_ProdutosOrigemEmpresa>
    {
        public TAB_ProdutosOrigemEmpresaMap()
        {
            this.ToTable("TAB_ProdutosOrigemEmpresa");
            this.HasKey(s => s.Cod);
        }
    }
}
