/*
 * Maps TAB_RelatorioClassificacaoClienteConfiguracoes to its table with Cod as key and fixes the
 * storage of its two interval limits.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_RelatorioClassificacaoClienteConfiguracoesMap : EntityTypeConfiguration<TAB_RelatorioClassificacaoClienteConfiguracoes>
    {
        public TAB_RelatorioClassificacaoClienteConfiguracoesMap()
        {
            ToTable("TAB_RelatorioClassificacaoClienteConfiguracoes");
            HasKey(s => s.Cod);

            // Both limits are decimal(18,2): 16 digits before the point and 2 after, so 1500.75
            // fits but a third decimal place is not kept.
            Property(e => e.IntervaloInferior).HasPrecision(18, 2).HasColumnType("decimal");
            Property(e => e.IntervaloSuperior).HasPrecision(18, 2).HasColumnType("decimal");

        }
    }
}
