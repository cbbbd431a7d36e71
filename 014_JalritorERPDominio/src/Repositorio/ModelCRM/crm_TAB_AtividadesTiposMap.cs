/*
 * Maps crm_TAB_AtividadesTipos to TAB_AtividadesTipos in schema crm and declares seven one-to-many
 * relationships from a type row, including a self-reference that forms a parent/child tree of
 * types. None cascade deletes.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesTiposMap : EntityTypeConfiguration<crm_TAB_AtividadesTipos>
    {
        public crm_TAB_AtividadesTiposMap()
        {
            ToTable("TAB_AtividadesTipos", "crm");
            // The key property is lowercase cod, unlike the Cod used by the other maps here; the
            // lambda must name the entity's property exactly.
            HasKey(s => s.cod);

            HasMany(e => e.TAB_Atividades)
                .WithOptional(e => e.crm_TAB_AtividadesTipos)
                .HasForeignKey(e => e.CodAtividadesTipos)
                .WillCascadeOnDelete(false);

            // Self-reference: CodPai points to another row of this table and is optional, so a
            // top-level type has a null CodPai; deleting a parent does not delete its children.
            HasMany(e => e.TAB_AtividadesTipos_TipoPai)
                .WithOptional(e => e.TAB_AtividadesTipos_Pai)
                .HasForeignKey(e => e.CodPai)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_AtividadesTiposCampos)
                .WithOptional(e => e.TAB_AtividadesTipos)
                .HasForeignKey(e => e.CodAtividadesTipos)
                .WillCascadeOnDelete(false);

            // Required, like the crm_TAB_OLAAtividadesStatus link below, so these rows must name a
            // type and block its deletion.
            HasMany(e => e.TAB_AtividadesTiposStatus)
                .WithRequired(e => e.crm_TAB_AtividadesTipos)
                .HasForeignKey(e => e.CodAtividadesTipos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_AtividadesCards)
                .WithOptional(e => e.TAB_AtividadesTipos)
                .HasForeignKey(e => e.CodAtividadesTipos)
                .WillCascadeOnDelete(false);

            HasMany(e => e.crm_TAB_OLAAtividadesStatus)
                .WithRequired(e => e.crm_TAB_AtividadesTipos)
                .HasForeignKey(e => e.CodAtividadesTipos)
                .WillCascadeOnDelete(false);

            // Optional link from crm_TAB_UsuariosGruposCRM through CodTipoAtividadePadraoCRM, a
            // foreign key name outside the CodAtividadesTipos pattern.
            HasMany(e => e.TAB_UsuariosGruposCRM)
                .WithOptional(e => e.crm_TAB_AtividadesTipos)
                .HasForeignKey(e => e.CodTipoAtividadePadraoCRM)
                .WillCascadeOnDelete(false);
        }
    }
}
