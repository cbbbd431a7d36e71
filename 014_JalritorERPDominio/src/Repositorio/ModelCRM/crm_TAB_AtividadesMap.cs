/*
 * Maps crm_TAB_Atividades to crm.TAB_Atividades keyed by Cod and declares it the parent end of
 * every child relation configured here. Children tied with WithRequired carry a non-nullable
 * CodAtividades; those tied with WithOptional (files, documents, matrix, products and TAB_Tarefas)
 * may exist without an activity. Cascade delete is off on every relation, so an activity's
 * children must be handled before the activity itself is deleted.
 */
using System.Data.Entity.ModelConfiguration; 
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    class crm_TAB_AtividadesMap : EntityTypeConfiguration<crm_TAB_Atividades>
    {
        public crm_TAB_AtividadesMap()
        {

            this.ToTable("TAB_Atividades", "crm");
            this.HasKey(s => s.Cod);

            // Stored as SQL Server money; HasPrecision(19, 4) matches that type, giving 4 digits
            // after the point and at most 15 before it.
            Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");

            #region Relation

            #region Relacionamento com Classes Relacionadas virá abaixo.

            // Required: each crm_TAB_AtividadesAlteracoesPrevisao row must carry a CodAtividades,
            // and while such rows exist they block deleting their activity.
            this.HasMany(e => e.crm_TAB_AtividadesAlteracoesPrevisao)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesAlteracoesPrioridades)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesAvaliacoes)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            // Optional: CodAtividades is nullable here, so a crm_TAB_AtividadesArquivos row can
            // stand alone, and deleting the activity does not remove it.
            this.HasMany(e => e.crm_TAB_AtividadesArquivos)
                .WithOptional(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesCamposEspecificosNew)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesDocumentos)
                .WithOptional(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesMatriz)
                .WithOptional(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesHistorico)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesLog)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesParticipantes)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            this.HasMany(e => e.crm_TAB_AtividadesProdutos)
                .WithOptional(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);

            // A link joins two activities: the activity's own links go through
            // CodAtividadesAntecessor, the links that lead to it through CodAtividadesSucessor.
            this.HasMany(e => e.crm_TAB_AtividadesVinculos)
                .WithRequired(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividadesAntecessor)
                .WillCascadeOnDelete(false);

            // Both foreign keys of a link point at this table, so each needs its own navigation
            // pair; an activity in either role cannot be deleted while those link rows exist.
            this.HasMany(e => e.crm_TAB_AtividadesVinculos_Sucessor)
                .WithRequired(e => e.crm_TAB_Atividades_Sucessor)
                .HasForeignKey(e => e.CodAtividadesSucessor)
                .WillCascadeOnDelete(false);

            // TAB_Tarefas rows may have a null CodAtividades, and deleting an activity leaves them
            // in place.
            this.HasMany(e => e.TAB_Tarefas)
                .WithOptional(e => e.crm_TAB_Atividades)
                .HasForeignKey(e => e.CodAtividades)
                .WillCascadeOnDelete(false);
            #endregion

            #endregion

        }
    }
}
