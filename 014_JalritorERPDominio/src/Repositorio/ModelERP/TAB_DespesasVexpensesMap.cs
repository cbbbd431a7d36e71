/*
 * Entity Framework mapping that binds TAB_DespesasVexpenses to its table and declares Cod as the
 * primary key, with no other column settings.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_DespesasVexpensesMap : EntityTypeConfiguration<TAB_DespesasVexpenses>
    {
        public TAB_DespesasVexpensesMap()
        {

            //Nome da tabela
            this.ToTable("TAB_DespesasVexpenses");

            //Chave primária.
            this.HasKey(s => s.Cod);
        }
    }
}
