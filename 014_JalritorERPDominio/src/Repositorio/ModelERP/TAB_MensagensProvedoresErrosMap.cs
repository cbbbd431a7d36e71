/*
 * Entity Framework mapping for TAB_MensagensProvedoresErros, giving only its table name and Cod as
 * the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_MensagensProvedoresErrosMap : EntityTypeConfiguration<TAB_MensagensProvedoresErros>
    {
        public TAB_MensagensProvedoresErrosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_MensagensProvedoresErros");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
