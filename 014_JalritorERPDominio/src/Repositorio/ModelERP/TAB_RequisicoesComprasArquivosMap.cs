/*
 * Maps TAB_RequisicoesComprasArquivos to the identically named table; Cod alone is the key, and
 * the link to its requisition is declared in the requisition mapping.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_RequisicoesComprasArquivosMap : EntityTypeConfiguration<TAB_RequisicoesComprasArquivos>
    {
        public TAB_RequisicoesComprasArquivosMap()
        {
            ToTable("TAB_RequisicoesComprasArquivos");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
