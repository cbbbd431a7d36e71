/*
 * Maps TAB_RequisicoesCompras to its table keyed by Cod and links each requisition to two child
 * sets, its products and its files.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RequisicoesComprasMap : EntityTypeConfiguration<TAB_RequisicoesCompras>
    {
        public TAB_RequisicoesComprasMap()
        {
            ToTable("TAB_RequisicoesCompras");
            HasKey(s => new { s.Cod });
            
            
            // Both children use an optional CodRequisicoesCompras key, so products and files can
            // exist without a requisition; cascade is off, so deleting a requisition deletes
            // neither.
            HasMany<TAB_RequisicoesComprasProdutos>(e => e.TAB_RequisicoesComprasProdutos).WithOptional(e => e.TAB_RequisicoesCompras).HasForeignKey(e => e.CodRequisicoesCompras).WillCascadeOnDelete(false);
            HasMany<TAB_RequisicoesComprasArquivos>(e => e.TAB_RequisicoesComprasArquivos).WithOptional(e => e.TAB_RequisicoesCompras).HasForeignKey(e => e.CodRequisicoesCompras).WillCascadeOnDelete(false);
        }
    }
}
