/*
 * Entity Framework mapping that binds TAB_MeiosPagamentosFormas to its table and keys it on Cod;
 * no further settings are made.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MeiosPagamentosFormasMap : EntityTypeConfiguration<TAB_MeiosPagamentosFormas>
    {
        public TAB_MeiosPagamentosFormasMap()
        {

            //Nome da tabela
            this.ToTable("TAB_MeiosPagamentosFormas");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
