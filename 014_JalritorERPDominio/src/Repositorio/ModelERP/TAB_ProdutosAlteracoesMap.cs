/*
 * Entity Framework mapping for TAB_ProdutosAlteracoes: table name plus Cod as primary key, and no
 * other column or relationship settings.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ProdutosAlteracoesMap : EntityTypeConfiguration<TAB_ProdutosAlteracoes>
    {
        public TAB_ProdutosAlteracoesMap()
        {

            //Nome da tabela
            this.ToTable("TAB_ProdutosAlteracoes");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
