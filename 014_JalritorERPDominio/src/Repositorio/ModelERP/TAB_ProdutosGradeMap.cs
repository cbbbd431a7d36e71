/*
 * Maps the product grade entity to TAB_ProdutosGrade with key Cod and declares its two child
 * collections. Neither collection cascades deletes from the grade.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.Data.Entity;
    using System.Data.Entity.ModelConfiguration;
    using System.ComponentModel.DataAnnotations.Schema;
    using Evvavex.RegrasPromocoes;


    [TipoMapeamento(EntidadeRaiz = false)]
    internal class TAB_ProdutosGradeMap : EntityTypeConfiguration<TAB_ProdutosGrade>
    {
        public TAB_ProdutosGradeMap()
        {
            this.ToTable("TAB_ProdutosGrade");
            this.HasKey(s => s.Cod);

            // E-commerce grade rows need a grade, because CodProdutosGrade is required. A grade
            // with such rows cannot be deleted until they are removed.
            this.HasMany(e => e.TAB_ProdutosECommerceGrades)
               .WithRequired(e => e.TAB_ProdutosGrade)
               .HasForeignKey(e => e.CodProdutosGrade)
               .WillCascadeOnDelete(false);

            // Grade type rows may stand alone, since their CodProdutosGrade is nullable.
            this.HasMany(e => e.TAB_ProdutosGradeTipo)
               .WithOptional(e => e.TAB_ProdutosGrade)
               .HasForeignKey(e => e.CodProdutosGrade)
               .WillCascadeOnDelete(false);
        }
    }


}
