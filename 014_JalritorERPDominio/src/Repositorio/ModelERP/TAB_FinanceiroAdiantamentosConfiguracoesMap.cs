/*
 * Entity Framework mapping for TAB_FinanceiroAdiantamentosConfiguracoes: the table name and Cod as
 * primary key are the only settings this configuration class makes.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroAdiantamentosConfiguracoesMap : EntityTypeConfiguration<TAB_FinanceiroAdiantamentosConfiguracoes>
    {
        public TAB_FinanceiroAdiantamentosConfiguracoesMap()
        {

            //Nome da tabela
            this.ToTable("TAB_FinanceiroAdiantamentosConfiguracoes");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
