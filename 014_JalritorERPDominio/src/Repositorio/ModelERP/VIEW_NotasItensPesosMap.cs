/*
 * Maps the VIEW_NotasItensPesos view as an entity with a two-column key, and types PesoBruto and
 * PesoLiquido as money.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class VIEW_NotasItensPesosMap : EntityTypeConfiguration<VIEW_NotasItensPesos>
    {
        #region Construtores

        public VIEW_NotasItensPesosMap()
        {
            ToTable("VIEW_NotasItensPesos");

            // A row is identified by the CodProdutos and CodNotasItens pair; rows that share a
            // pair would collapse into one entity.
            HasKey(s => new {s.CodProdutos, s.CodNotasItens});

            Property(e => e.PesoBruto).HasPrecision(19, 4).HasColumnType("money");
            Property(e => e.PesoLiquido).HasPrecision(19, 4).HasColumnType("money");
        }

        #endregion
    }
}
