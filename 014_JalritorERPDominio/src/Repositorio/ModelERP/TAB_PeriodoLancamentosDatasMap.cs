/*
 * Entity Framework mapping that binds TAB_PeriodoLancamentosDatas to its same-named table and
 * makes Cod the one-column primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PeriodoLancamentosDatasMap : EntityTypeConfiguration<TAB_PeriodoLancamentosDatas>
    {
        public TAB_PeriodoLancamentosDatasMap()
        {
            ToTable("TAB_PeriodoLancamentosDatas");
            HasKey(s => new { s.Cod, });
        }
    }
}
