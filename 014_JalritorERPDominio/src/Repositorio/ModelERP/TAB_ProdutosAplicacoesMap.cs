/*
 * Entity Framework mapping that binds TAB_ProdutosAplicacoes to the same-named table with Cod as
 * primary key and no further configuration.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosAplicacoesMap : EntityTypeConfiguration<TAB_ProdutosAplicacoes>
    {
        public TAB_ProdutosAplicacoesMap()
        {
            ToTable("TAB_ProdutosAplicacoes");
            HasKey(s => s.Cod);
        }
    }
}
