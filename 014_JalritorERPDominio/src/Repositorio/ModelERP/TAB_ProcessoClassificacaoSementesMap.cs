/*
 * Entity Framework mapping for TAB_ProcessoClassificacaoSementes that sets its table and Cod key
 * and fixes decimal precision for the readings, weights and loss figures.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProcessoClassificacaoSementesMap : EntityTypeConfiguration<TAB_ProcessoClassificacaoSementes>
    {
        public TAB_ProcessoClassificacaoSementesMap()
        {
            ToTable("TAB_ProcessoClassificacaoSementes");
            HasKey(s => s.Cod);

            // Readings, total weight and production use precision 15 with scale 2, which allows up
            // to 13 integer digits.
            Property(e => e.LeituraInicial).HasPrecision(15, 2);
            Property(e => e.LeituraFinal).HasPrecision(15, 2);
            Property(e => e.PesoTotal).HasPrecision(15, 2);
            Property(e => e.Producao).HasPrecision(15, 2);
            // QuebraTotal uses precision 5 with scale 2, so it cannot exceed 999.99.
            Property(s => s.QuebraTotal).HasPrecision(5, 2);
        }
    }
}
