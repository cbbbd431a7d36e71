/*
 * Entity Framework mapping that binds TAB_PreVendaDevolucaoItens to its table and uses Cod as
 * primary key, with nothing else configured.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_PreVendaDevolucaoItensMap : EntityTypeConfiguration<TAB_PreVendaDevolucaoItens>
    {
        public TAB_PreVendaDevolucaoItensMap()
        {

            //Nome da tabela
            this.ToTable("TAB_PreVendaDevolucaoItens");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
