/*
 * Configures TAB_FiltrosParametrosPersonalizados: its table, the Cod key and two one-to-many
 * relations in which it is the principal. Its items link to it optionally, and the automatic
 * report-sending filter rows link to it as required. Cascade delete is off for both.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FiltrosParametrosMap : EntityTypeConfiguration<TAB_FiltrosParametrosPersonalizados>
    {
        public TAB_FiltrosParametrosMap()
        {
            ToTable("TAB_FiltrosParametrosPersonalizados");
            this.HasKey(s => s.Cod);

            // Items may exist without a parent filter because CodFiltrosParametrosPersonalizados
            // is nullable here.
            this.HasMany(e => e.TAB_FiltrosParametrosPersonalizadosItens).WithOptional(e => e.TAB_FiltrosParametrosPersonalizados).HasForeignKey(e => e.CodFiltrosParametrosPersonalizados).WillCascadeOnDelete(false);

            // Required: while any automatic-report filter row references this filter, the database
            // refuses to delete it.
            this.HasMany(e => e.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros).WithRequired(e => e.TAB_FiltrosParametrosPersonalizados).HasForeignKey(e => e.CodFiltrosParametrosPersonalizados).WillCascadeOnDelete(false);
        }
    }
}
