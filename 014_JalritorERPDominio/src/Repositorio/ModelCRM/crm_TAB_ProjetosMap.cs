/*
 * Maps projects to crm.TAB_Projetos, keyed on Cod, and declares from this side the links to ten
 * child collections, all through a CodProjetos column. Nine are required, so their rows cannot
 * exist without a project; only activities are optional. Because none cascade, deleting a project
 * fails until every dependent row is removed or detached.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{

// TAB_Projetos
internal class crm_TAB_ProjetosMap : EntityTypeConfiguration<crm_TAB_Projetos>
{
    public crm_TAB_ProjetosMap()
    {
        this.ToTable("TAB_Projetos", "crm");

        // Primary Key
        this.HasKey(s => s.Cod);

        // Relationships
        this.HasMany(e => e.crm_TAB_ProjetosAlteracoesPrevisao)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        // An activity may have a null CodProjetos. Its links to a stage and to a sprint use their
        // own columns, configured in crm_TAB_ProjetosEtapasMap and crm_TAB_ConfiguracoesSprintMap.
        this.HasMany(e => e.crm_TAB_Atividades)
            .WithOptional(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        // The map classes for crm_TAB_ProjetosAgenda, crm_TAB_ProjetosArquivos,
        // crm_TAB_ProjetosMembros and crm_TAB_ProjetosNoticias set only table and key, so these
        // required links are defined here, and changes to them belong in this block.
        this.HasMany(e => e.crm_TAB_ProjetosAgenda)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosArquivos)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosEtapas)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosMembros)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosNoticias)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosRecursos)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosRequisitos)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);

        this.HasMany(e => e.crm_TAB_ProjetosRiscos)
            .WithRequired(e => e.crm_TAB_Projetos)
            .HasForeignKey(e => e.CodProjetos)
            .WillCascadeOnDelete(false);
    }
}

}
