/*
 * Maps crm_TAB_BibliotecaConteudo to TAB_BibliotecaConteudo in schema crm and declares six
 * required, non-cascading relationships from a content row to the rows that reference it. Because
 * each is required without cascade, a content row cannot be deleted while any dependent row still
 * points at it.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_BibliotecaConteudoMap : EntityTypeConfiguration<crm_TAB_BibliotecaConteudo>
    {
        public crm_TAB_BibliotecaConteudoMap()
        {
            ToTable("TAB_BibliotecaConteudo", "crm");
            HasKey(s => s.Cod);
            // Link rows pair content with activities; crm_TAB_AtividadesBibliotecaConteudoMap only
            // sets their table and key.
            HasMany(e => e.crm_TAB_AtividadesBibliotecaConteudo)
                .WithRequired(e => e.crm_TAB_BibliotecaConteudo)
                .HasForeignKey(e => e.CodBibliotecaConteudo)
                .WillCascadeOnDelete(false);

            // Required attachments through CodBibliotecaConteudo.
            HasMany(e => e.crm_TAB_BibliotecaConteudoAnexos)
                .WithRequired(e => e.crm_TAB_BibliotecaConteudo)
                .HasForeignKey(e => e.CodBibliotecaConteudo)
                .WillCascadeOnDelete(false);

            // Required interactions through CodBibliotecaConteudo.
            HasMany(e => e.crm_TAB_BibliotecaInteracoes)
                .WithRequired(e => e.crm_TAB_BibliotecaConteudo)
                .HasForeignKey(e => e.CodBibliotecaConteudo)
                .WillCascadeOnDelete(false);

            // Required comments through CodBibliotecaConteudo.
            HasMany(e => e.crm_TAB_BibliotecaConteudoComentarios)
                .WithRequired(e => e.crm_TAB_BibliotecaConteudo)
                .HasForeignKey(e => e.CodBibliotecaConteudo)
                .WillCascadeOnDelete(false);

            // Here the foreign key is Cod on crm_TAB_BibliotecaConteudoRelacionadas, while the
            // next relationship uses CodBibliotecaConteudo, so one related-content row references
            // two content rows, one through each column.
            HasMany(e => e.crm_TAB_BibliotecaConteudoRelacionadas)
                .WithRequired(e => e.crm_TAB_BibliotecaConteudo)
                .HasForeignKey(e => e.Cod)
                .WillCascadeOnDelete(false);

            // Second side of that pairing: separate navigation names keep Entity Framework from
            // merging the two relationships into one.
            HasMany(e => e.crm_TAB_BibliotecaConteudoRelacionadas_Relacao)
                .WithRequired(e => e.crm_TAB_BibliotecaConteudo_Relacionada)
                .HasForeignKey(e => e.CodBibliotecaConteudo)
                .WillCascadeOnDelete(false);
        }
    }
}
