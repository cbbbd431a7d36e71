/*
 * Configures how Entity Framework maps TAB_OrdensServicosNew: the table name, Cod as key, two
 * money columns and four one-to-many links to child collections. Each child holds an optional
 * foreign key CodOrdensServicosNew, so a child row may be saved with no parent.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_OrdensServicosNewMap : EntityTypeConfiguration<TAB_OrdensServicosNew>
    {
        public TAB_OrdensServicosNewMap()
        {
            // Table & Column Mappings
            ToTable("TAB_OrdensServicosNew");

            //PK
            HasKey(s => s.Cod);


            //precisão dos campos de dinheiro
            this.Property(e => e.ValorDesconto)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Like ValorDesconto, this is stored as SQL Server money, so at most four decimal
            // places are kept.
            this.Property(e => e.ValorFrete)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // With cascade off, the database keeps child rows when the parent is deleted. EF
            // clears the key only on children it is tracking, so untracked children make the
            // delete fail on the foreign key.
            HasMany(e => e.TAB_OrdensServicosNewInteracoes)
             .WithOptional(e => e.TAB_OrdensServicosNew)
             .HasForeignKey(e => e.CodOrdensServicosNew)
             .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_OrdensServicosNewArquivos)
              .WithOptional(e => e.TAB_OrdensServicosNew)
              .HasForeignKey(e => e.CodOrdensServicosNew)
              .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_OrdensServicosNewProdutos)
            .WithOptional(e => e.TAB_OrdensServicosNew)
            .HasForeignKey(e => e.CodOrdensServicosNew)
            .WillCascadeOnDelete(false);

            HasMany(e => e.TAB_OrdensServicosNewCheckListObjetos)
            .WithOptional(e => e.TAB_OrdensServicosNew)
            .HasForeignKey(e => e.CodOrdensServicosNew)
            .WillCascadeOnDelete(false);

        }
    }
}
