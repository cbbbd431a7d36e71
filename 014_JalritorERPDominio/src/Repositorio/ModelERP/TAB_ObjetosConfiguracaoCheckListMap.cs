/*
 * Maps TAB_ObjetosConfiguracaoCheckList to its table, keyed on Cod, as parent of four child
 * collections, none of which cascades on delete. The links from TAB_EtiquetasLayoutsConfiguracoes
 * and TAB_OrdensServicosNewCheckListObjetos are optional, so their CodObjetosConfiguracaoCheckList
 * may be null. The two Auryn links are required.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{

    #region TAB_ObjetosConfiguracaoCheckListMap

    internal class TAB_ObjetosConfiguracaoCheckListMap : System.Data.Entity.ModelConfiguration.EntityTypeConfiguration<TAB_ObjetosConfiguracaoCheckList>
    {
        public TAB_ObjetosConfiguracaoCheckListMap()
        {
            // Primary Key
            this.ToTable("TAB_ObjetosConfiguracaoCheckList");
            this.HasKey(s => s.Cod);
            


            // Relationship


            this.HasMany(e => e.TAB_EtiquetasLayoutsConfiguracoes).WithOptional(e => e.TAB_ObjetosConfiguracaoCheckList).HasForeignKey(e => e.CodObjetosConfiguracaoCheckList).WillCascadeOnDelete(false);


            // WithRequired makes CodObjetosConfiguracaoCheckList non-nullable, so each row must
            // point to an existing check-list entry. With no cascade, that entry cannot be deleted
            // while such rows still reference it.
            this.HasMany(e => e.TAB_AurynConfiguracoesCheckListObjetos).WithRequired(e => e.TAB_ObjetosConfiguracaoCheckList).HasForeignKey(e => e.CodObjetosConfiguracaoCheckList).WillCascadeOnDelete(false);


            this.HasMany(e => e.TAB_OrdensServicosNewCheckListObjetos).WithOptional(e => e.TAB_ObjetosConfiguracaoCheckList).HasForeignKey(e => e.CodObjetosConfiguracaoCheckList).WillCascadeOnDelete(false);


            // Required like the TAB_AurynConfiguracoesCheckListObjetos link, so the same delete
            // order applies.
            this.HasMany(e => e.TAB_AurynPendenciasCheckListObjetos).WithRequired(e => e.TAB_ObjetosConfiguracaoCheckList).HasForeignKey(e => e.CodObjetosConfiguracaoCheckList).WillCascadeOnDelete(false);



        }
    }

    #endregion

}
