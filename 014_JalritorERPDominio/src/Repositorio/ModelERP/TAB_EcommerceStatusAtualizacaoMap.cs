/*
 * Entity Framework mapping that points TAB_EcommerceStatusAtualizacao at its table and makes Cod
 * the primary key; nothing else is configured.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EcommerceStatusAtualizacaoMap : EntityTypeConfiguration<TAB_EcommerceStatusAtualizacao>
    {
        public TAB_EcommerceStatusAtualizacaoMap()
        {

            //Nome da tabela
            this.ToTable("TAB_EcommerceStatusAtualizacao");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
