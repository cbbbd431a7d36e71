/*
 * Maps TAB_PeriodosPremiacoesProdutos to its table, keyed on Cod, as parent of TAB_Premiacoes
 * rows. WithRequired makes CodPeriodosPremiacoesProdutos non-nullable, and with cascade off a
 * period with awards cannot be deleted until those awards are removed.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_PeriodosPremiacoesProdutosMap

    internal class TAB_PeriodosPremiacoesProdutosMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_PeriodosPremiacoesProdutos>
    {
        public TAB_PeriodosPremiacoesProdutosMap()
        {
            // Primary Key
            this.ToTable("TAB_PeriodosPremiacoesProdutos");
            this.HasKey(s => s.Cod);
            


            // Relationship


            this.HasMany(e => e.TAB_Premiacoes).WithRequired(e => e.TAB_PeriodosPremiacoesProdutos).HasForeignKey(e => e.CodPeriodosPremiacoesProdutos).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
