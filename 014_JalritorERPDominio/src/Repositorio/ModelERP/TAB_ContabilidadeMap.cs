/*
 * Maps TAB_Contabilidade to its table with Cod as key, stores Valor as money and caps the length
 * of three text columns.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ContabilidadeMap : EntityTypeConfiguration<TAB_Contabilidade>
    {
        public TAB_ContabilidadeMap()
        {
            ToTable("TAB_Contabilidade");
            this.HasKey(s => s.Cod);
            this.Property(s => s.Valor).HasColumnType("money").HasPrecision(19, 4);
            this.Property(s => s.HistoricoComplementar).HasMaxLength(100);
            // A maximum length of 1 holds a single-character code. Longer values fail Entity
            // Framework validation on save.
            this.Property(s => s.TipoLancamento).HasMaxLength(1);
            this.Property(s => s.FechamentoMesAno).HasMaxLength(50);
        }
    }
}
