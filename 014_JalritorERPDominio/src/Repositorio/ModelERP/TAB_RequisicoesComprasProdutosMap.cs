/*
 * Maps TAB_RequisicoesComprasProdutos to its same-named table keyed by Cod; its optional link to a
 * requisition is declared in the requisition mapping.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RequisicoesComprasProdutosMap : EntityTypeConfiguration<TAB_RequisicoesComprasProdutos>
    {
        public TAB_RequisicoesComprasProdutosMap()
        {
            ToTable("TAB_RequisicoesComprasProdutos");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
