/*
 * Maps TAB_GruposAprovacoes to its table, keyed by Cod, and links each group to its value ranges.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GruposAprovacoesMap : EntityTypeConfiguration<TAB_GruposAprovacoes>
    {
        public TAB_GruposAprovacoesMap()
        {
            ToTable("TAB_GruposAprovacoes");
            HasKey(s => new { s.Cod });
            
            
            // Ranges may exist without a group since CodGruposAprovacoes is optional; cascade is
            // off, so deleting a group does not delete its ranges.
            HasMany<TAB_GruposAprovacoesFaixasValores>(e => e.TAB_GruposAprovacoesFaixasValores).WithOptional(e => e.TAB_GruposAprovacoes).HasForeignKey(e => e.CodGruposAprovacoes).WillCascadeOnDelete(false);
        }
    }
}
