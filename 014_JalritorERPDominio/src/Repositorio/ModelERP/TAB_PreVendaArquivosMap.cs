/*
 * Entity Framework mapping for TAB_PreVendaArquivos that only sets the table name and makes Cod
 * the primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PreVendaArquivosMap : EntityTypeConfiguration<TAB_PreVendaArquivos>
    {
        public TAB_PreVendaArquivosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_PreVendaArquivos");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
