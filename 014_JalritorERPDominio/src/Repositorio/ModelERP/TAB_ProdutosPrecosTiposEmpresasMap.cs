/*
 * Maps TAB_ProdutosPrecosTiposEmpresas to the table of the same name and makes Cod its primary
 * key; no other column or relationship is configured here.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosPrecosTiposEmpresasMap : EntityTypeConfiguration<TAB_ProdutosPrecosTiposEmpresas>
    {
        public TAB_ProdutosPrecosTiposEmpresasMap()
        {
            ToTable("TAB_ProdutosPrecosTiposEmpresas");
            HasKey(s => s.Cod);
        }
    }
}
