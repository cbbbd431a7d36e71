/*
 * Maps TAB_ProdutosECommerceGrade to its table of the same name with Cod as primary key; other
 * columns follow conventions.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosECommerceGradeMap : EntityTypeConfiguration<TAB_ProdutosECommerceGrade>
    {
        public TAB_ProdutosECommerceGradeMap()
        {
            ToTable("TAB_ProdutosECommerceGrade");
            HasKey(s => s.Cod);
        }
    }
}
