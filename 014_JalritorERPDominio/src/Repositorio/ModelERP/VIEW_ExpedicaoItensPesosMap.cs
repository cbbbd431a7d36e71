/*
 * Maps the VIEW_ExpedicaoItensPesos view as an entity keyed by CodExpedicaoItens, with PesoBruto
 * and PesoLiquido typed as money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_ExpedicaoItensPesosMap : EntityTypeConfiguration<VIEW_ExpedicaoItensPesos>
    {
        #region Construtores

        public VIEW_ExpedicaoItensPesosMap()
        {
            ToTable("VIEW_ExpedicaoItensPesos");

            // The anonymous type has one member, so this acts as an ordinary single-column key:
            // one entity per CodExpedicaoItens.
            HasKey(s => new {s.CodExpedicaoItens});

            Property(s => s.PesoBruto).HasPrecision(19, 4).HasColumnType("money");
            Property(s => s.PesoLiquido).HasPrecision(19, 4).HasColumnType("money");
        }

        #endregion
    }
}
