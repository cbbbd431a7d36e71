/*
 * Maps crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas to
 * crm.TAB_AtividadesGruposMatrizCriteriosEntradaEscalas keyed by Cod, and makes it the optional
 * parent of crm_TAB_AtividadesMatriz rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalasMap : EntityTypeConfiguration<crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas>
    {
        public crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalasMap()
        {
            this.ToTable("TAB_AtividadesGruposMatrizCriteriosEntradaEscalas", "crm");
            this.HasKey(s => s.Cod);


            #region Relations

            #region Relacionamento com Classes Relacionadas virá abaixo.
            
            // CodAtividadesGruposMatrizCriteriosEntradaEscalas is nullable, so a matrix row may
            // have no scale; with cascade off, deleting a scale does not delete its matrix rows,
            // whose key must be cleared or repointed first.
            this.HasMany(e => e.crm_TAB_AtividadesMatriz)
                .WithOptional(e => e.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas)
                .HasForeignKey(e => e.CodAtividadesGruposMatrizCriteriosEntradaEscalas)
                .WillCascadeOnDelete(false);

            #endregion

            #endregion
        }
    }
}
