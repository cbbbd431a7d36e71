/*
 * Maps TAB_ProdutosFornecedores to its table keyed by Cod; no relations or column sizes are set
 * here, so conventions apply.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosFornecedoresMap : EntityTypeConfiguration<TAB_ProdutosFornecedores>
    {
        public TAB_ProdutosFornecedoresMap()
        {
            ToTable("TAB_ProdutosFornecedores");
            HasKey(s => s.Cod);
            
            
        }
    }
}
