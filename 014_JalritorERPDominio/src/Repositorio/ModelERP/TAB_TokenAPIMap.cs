/*
 * Tells Entity Framework how TAB_TokenAPI is stored: its table, its Cod primary key, and three
 * one-to-many links from a token to rows that point back at it through their own CodTokenAPI
 * column.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_TokenAPIMap : EntityTypeConfiguration<TAB_TokenAPI>
    {
        public TAB_TokenAPIMap()
        {
            ToTable("TAB_TokenAPI");
            HasKey(s => new { s.Cod, });

            // Automatic routines and SQL query rows must name a token, because this link and the
            // next are required, and with cascade off the database keeps them when a token is
            // deleted.
            HasMany(e => e.TAB_RotinasAutomaticas)
                .WithRequired(e => e.TAB_TokenAPI)
                .HasForeignKey(e => e.CodTokenAPI)
                .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_TokenAPIQuerySQL)
                .WithRequired(e => e.TAB_TokenAPI)
                .HasForeignKey(e => e.CodTokenAPI)
                .WillCascadeOnDelete(false);

            // Unlike the two links above, an e-commerce row may leave CodTokenAPI null.
            HasMany(e => e.TAB_ECommerce)
                .WithOptional(e => e.TAB_TokenAPI)
                .HasForeignKey(e => e.CodTokenAPI)
                .WillCascadeOnDelete(false);
        }
    }
}
