/*
 * Maps TAB_ICMFora to its table, with Cod as the key, and stores its five rate properties in the
 * SQL Server money type.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ICMForaMap : EntityTypeConfiguration<TAB_ICMFora>
    {
        public TAB_ICMForaMap()
        {
            ToTable("TAB_ICMFora");
            HasKey(s => s.Cod);

            // HasColumnType chooses the column type. money keeps four decimal places and the 19,4
            // precision matches it, so a rate of 17.5 is stored as 17.5000.
            Property(s => s.AlicotaDiferenciadaImportacao)
                .HasPrecision(19, 4)
                .HasColumnType("money");


            Property(s => s.AlicotaDiferenciadaImportacaoF)
                .HasPrecision(19, 4)
                .HasColumnType("money");


            Property(s => s.AlicotaInterna)
                .HasPrecision(19, 4)
                .HasColumnType("money");


            Property(s => s.AlicotaPessoaFisica)
                .HasPrecision(19, 4)
                .HasColumnType("money");


            Property(s => s.AlicotaPessoaJuridica)
                .HasPrecision(19, 4)
                .HasColumnType("money");
        }

    }
}
