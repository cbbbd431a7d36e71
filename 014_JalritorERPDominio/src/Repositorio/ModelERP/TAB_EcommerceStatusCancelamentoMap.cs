/*
 * Entity Framework mapping for TAB_EcommerceStatusCancelamento: sets the table name and uses Cod
 * as the primary key, with no further column settings here.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EcommerceStatusCancelamentoMap : EntityTypeConfiguration<TAB_EcommerceStatusCancelamento>
    {
        public TAB_EcommerceStatusCancelamentoMap()
        {

            //Nome da tabela
            this.ToTable("TAB_EcommerceStatusCancelamento");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
