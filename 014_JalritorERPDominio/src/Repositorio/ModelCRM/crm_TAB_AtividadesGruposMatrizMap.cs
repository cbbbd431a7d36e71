/*
 * Maps crm_TAB_AtividadesGruposMatriz to crm.TAB_AtividadesGruposMatriz keyed by Cod, as required
 * parent of both its entry and exit criteria, which use the same foreign key name
 * CodAtividadesGruposMatriz.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesGruposMatrizMap : EntityTypeConfiguration<crm_TAB_AtividadesGruposMatriz>
    {
        public crm_TAB_AtividadesGruposMatrizMap()
        {
            this.ToTable("TAB_AtividadesGruposMatriz", "crm");
            this.HasKey(s => s.Cod);


            #region Relations

            #region Relacionamento com Classes Relacionadas virá abaixo.
            
            // Every entry criterion needs a group; since deletes do not cascade, its criteria must
            // be removed before the group itself.
            this.HasMany(e => e.crm_TAB_AtividadesGruposMatrizCriteriosEntrada)
                .WithRequired(e => e.crm_TAB_AtividadesGruposMatriz)
                .HasForeignKey(e => e.CodAtividadesGruposMatriz)
                .WillCascadeOnDelete(false);

            // Same rule for exit criteria, so both child tables must hold no rows for a group
            // before that group can be deleted.
            this.HasMany(e => e.crm_TAB_AtividadesGruposMatrizCriteriosSaida)
                .WithRequired(e => e.crm_TAB_AtividadesGruposMatriz)
                .HasForeignKey(e => e.CodAtividadesGruposMatriz)
                .WillCascadeOnDelete(false);

            #endregion

            #endregion
        }
    }
}
