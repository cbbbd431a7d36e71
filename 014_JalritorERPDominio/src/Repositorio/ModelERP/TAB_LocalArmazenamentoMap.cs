/*
 * Maps TAB_LocalArmazenamento to its table, with Cod as the key, and leaves column types and
 * relationships to Entity Framework conventions.
 */
using System.Data.Entity.ModelConfiguration;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_LocalArmazenamentoMap : EntityTypeConfiguration<TAB_LocalArmazenamento>
    {
        public TAB_LocalArmazenamentoMap()
        {
            ToTable("TAB_LocalArmazenamento");
            HasKey(s => s.Cod);
        }
    }
}
