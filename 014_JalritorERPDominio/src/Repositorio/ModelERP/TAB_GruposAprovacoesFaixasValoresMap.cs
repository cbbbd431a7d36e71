/*
 * Maps TAB_GruposAprovacoesFaixasValores to its table keyed by Cod, fixes the precision of
 * ValorFinal and ties each range to its approver rows.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GruposAprovacoesFaixasValoresMap : EntityTypeConfiguration<TAB_GruposAprovacoesFaixasValores>
    {
        public TAB_GruposAprovacoesFaixasValoresMap()
        {
            ToTable("TAB_GruposAprovacoesFaixasValores");
            HasKey(s => new { s.Cod });
            // ValorFinal becomes decimal(15,2): up to 13 digits before the point and 2 after, so
            // 1234567890123.45 fits.
            Property(e => e.ValorFinal).HasPrecision(15, 2);
            Property(e => e.ValorFinal).HasPrecision(15, 2);
            
            // Each approver row must reference an existing range through
            // CodGruposAprovacoesFaixasValores; with cascade off, a range's approvers must be
            // removed before the range.
            HasMany<TAB_GruposAprovacoesFaixasValoresAprovadores>(e => e.TAB_GruposAprovacoesFaixasValoresAprovadores).WithRequired(e => e.TAB_GruposAprovacoesFixasValores).HasForeignKey(e => e.CodGruposAprovacoesFaixasValores).WillCascadeOnDelete(false);
        }
    }
}
