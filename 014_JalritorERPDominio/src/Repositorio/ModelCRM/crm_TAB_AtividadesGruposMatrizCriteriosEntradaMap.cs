/*
 * Maps crm_TAB_AtividadesGruposMatrizCriteriosEntrada to
 * crm.TAB_AtividadesGruposMatrizCriteriosEntrada keyed by Cod, and makes it the required parent of
 * its scale rows.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesGruposMatrizCriteriosEntradaMap : EntityTypeConfiguration<crm_TAB_AtividadesGruposMatrizCriteriosEntrada>
    {
        public crm_TAB_AtividadesGruposMatrizCriteriosEntradaMap()
        {
            this.ToTable("TAB_AtividadesGruposMatrizCriteriosEntrada", "crm");
            this.HasKey(s => s.Cod);


            #region Relations

            #region Relacionamento com Classes Relacionadas virá abaixo.

            // WithRequired makes CodAtividadesGruposMatrizCriteriosEntrada non-nullable, so every
            // scale belongs to exactly one input criterion; with no cascade, a criterion that
            // still has scales cannot be deleted until those scales are removed.
            this.HasMany(e => e.crm_TAB_AtividadesGruposMatrizCriteriosEntradaEscalas)
                .WithRequired(e => e.crm_TAB_AtividadesGruposMatrizCriteriosEntrada)
                .HasForeignKey(e => e.CodAtividadesGruposMatrizCriteriosEntrada)
                .WillCascadeOnDelete(false);

            #endregion

            #endregion
        }
    }
}
