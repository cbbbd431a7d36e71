/*
 * Configures TAB_UsuariosGrupos as the principal of twenty-one one-to-many relationships, each
 * from a group to a collection of rows whose CodUsuariosGrupos column points back at it. Every
 * relationship turns cascade delete off, so deleting a group never makes the database remove
 * dependent rows. Only the link to group-member rows is required; every other link is optional, so
 * those rows may carry no group at all. Each dependent entity must expose both a
 * TAB_UsuariosGrupos navigation property and a CodUsuariosGrupos property, because the lambdas
 * here refer to them by name.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosGruposMap : EntityTypeConfiguration<TAB_UsuariosGrupos>
    {
        public TAB_UsuariosGruposMap()
        {
            ToTable("TAB_UsuariosGrupos");
            HasKey(s => new { s.Cod, });

            // WithOptional makes CodUsuariosGrupos on access rows nullable, so an access row can
            // exist without a group; the same holds for every WithOptional link below. For
            // example, a TAB_UsuariosAcessos row with CodUsuariosGrupos null belongs to no group
            // and is never reached through any group's collection.
            HasMany(e => e.TAB_UsuariosAcessos)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosEmpresas)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosFuncionarios)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosBancos)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosCondicoes)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            // This is the one required link: every group-member row must reference an existing
            // group, so its CodUsuariosGrupos is non-nullable. Because cascade is off, a group
            // that still has member rows cannot be deleted in the database until those rows are
            // removed or pointed at another group.
            HasMany(e => e.TAB_UsuariosGruposUsuarios)
                .WithRequired(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosNaturezaOperacao)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosPermissoes)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosProdutosPrecosTipos)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosPermissoesCRM)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosGruposCRM)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosBibliotecaConteudoStatusCRM)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            // The crm_-prefixed collection follows the same optional pattern as the other links;
            // only its navigation name differs.
            HasMany(e => e.crm_TAB_UsuariosCRM)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosPermissoesCRMAtividadesTiposCampos)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosHorasBloqueio)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosSetores)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosPedidosStatus)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosPedidosStatusLogistica)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_UsuariosOrdensServicosNewStatus)
                .WithOptional(e => e.TAB_UsuariosGrupos)
                .HasForeignKey(e => e.CodUsuariosGrupos)
                .WillCascadeOnDelete(false);

            // A new table tied to a group needs one more block like this, using WithRequired
            // instead of WithOptional if its CodUsuariosGrupos must never be null.
            HasMany(e => e.TAB_UsuariosPreVendaStatus)
               .WithOptional(e => e.TAB_UsuariosGrupos)
               .HasForeignKey(e => e.CodUsuariosGrupos)
               .WillCascadeOnDelete(false);
        }
    }
}
