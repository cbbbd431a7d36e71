/*
 * Maps TAB_ProdutosICMS to its table keyed by Cod; base, rate, MVA and deferred rate are stored as
 * money with four decimals.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosICMSMap : EntityTypeConfiguration<TAB_ProdutosICMS>
    {
        public TAB_ProdutosICMSMap()
        {
            ToTable("TAB_ProdutosICMS");
            HasKey(s => s.Cod);
            Property(e => e.Base).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.Aliquota).HasPrecision(19, 4).HasColumnType("money");
            // Unlike its neighbours, AliquotaFCPICMS is a plain decimal(6,4): two digits before
            // the point and four after, so 2.0000 fits and the maximum is 99.9999.
            Property(e => e.AliquotaFCPICMS).HasPrecision(6, 4).HasColumnType("decimal");
            Property(e => e.MVA).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.AliquotaICMDiferido).HasPrecision(19, 4).HasColumnType("money");

        }
    }
}
