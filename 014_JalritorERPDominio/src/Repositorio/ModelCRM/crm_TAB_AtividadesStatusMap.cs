/*
 * Maps crm_TAB_AtividadesStatus to TAB_AtividadesStatus in schema crm and declares eight
 * one-to-many relationships from a status row to the entities that reference it, all with cascade
 * delete turned off. Most use a foreign key named CodAtividadesStatus; three groups relationships
 * and the log relationship use their own column names.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesStatusMap : EntityTypeConfiguration<crm_TAB_AtividadesStatus>
    {
        public crm_TAB_AtividadesStatusMap()
        {
            ToTable("TAB_AtividadesStatus", "crm");
            HasKey(s => s.Cod);

            // Required: every crm_TAB_OLAAtividadesStatus row must point at a status, and such
            // rows prevent that status from being deleted.
            HasMany(e => e.crm_TAB_OLAAtividadesStatus)
                .WithRequired(e => e.crm_TAB_AtividadesStatus)
                .HasForeignKey(e => e.CodAtividadesStatus)
                .WillCascadeOnDelete(false);

            // Required link through CodAtividadesStatus; crm_TAB_AtividadesStatusTarefasTiposMap
            // only sets the table and key.
            HasMany(e => e.crm_TAB_AtividadesStatusTarefasTipos)
                .WithRequired(e => e.crm_TAB_AtividadesStatus)
                .HasForeignKey(e => e.CodAtividadesStatus)
                .WillCascadeOnDelete(false);

            // Required link; together with the required type link in crm_TAB_AtividadesTiposMap
            // this row references both a type and a status.
            HasMany(e => e.crm_TAB_AtividadesTiposStatus)
                .WithRequired(e => e.crm_TAB_AtividadesStatus)
                .HasForeignKey(e => e.CodAtividadesStatus)
                .WillCascadeOnDelete(false);

            // The three relationships to crm_TAB_AtividadesGrupos each name their own navigation
            // pair and foreign key, because one group row can reference up to three different
            // status rows and Entity Framework cannot infer which column belongs to which
            // navigation.
            HasMany(e => e.crm_TAB_AtividadesGrupos_AtividadeAberta)
                .WithOptional(e => e.TAB_AtividadesStatus_Aberta)
                .HasForeignKey(e => e.CodAtividadesStatusAberta)
                .WillCascadeOnDelete(false);


            // Optional, through CodAtividadesStatusAbertaEmProjeto, so that column may be null
            // independently of CodAtividadesStatusAberta.
            HasMany(e => e.crm_TAB_AtividadesGrupos_AtividadeAbertaProjeto)
                .WithOptional(e => e.TAB_AtividadesStatus_AbertaProjeto)
                .HasForeignKey(e => e.CodAtividadesStatusAbertaEmProjeto)
                .WillCascadeOnDelete(false);

            // Optional, through CodStatusPadraoReaberturaAtividade, whose name does not follow the
            // CodAtividadesStatus pattern.
            HasMany(e => e.crm_TAB_AtividadesGrupos_ReaberturaAtividade)
                .WithOptional(e => e.TAB_AtividadesStatus_ReaberturaAtividade)
                .HasForeignKey(e => e.CodStatusPadraoReaberturaAtividade)
                .WillCascadeOnDelete(false);


            // On crm_TAB_AtividadesLog the foreign key property is Status, not
            // CodAtividadesStatus; it is optional, so a log row may carry no status.
            HasMany(e => e.crm_TAB_AtividadesLog)
                .WithOptional(e => e.crm_TAB_AtividadesStatus)
                .HasForeignKey(e => e.Status)
                .WillCascadeOnDelete(false);

            // Required: every crm_TAB_ConfiguracoesAtividades row needs a status, which then
            // cannot be deleted while referenced.
            HasMany(e => e.crm_TAB_ConfiguracoesAtividades)
                .WithRequired(e => e.crm_TAB_AtividadesStatus)
                .HasForeignKey(e => e.CodAtividadesStatus)
                .WillCascadeOnDelete(false);

        }
    }
}
