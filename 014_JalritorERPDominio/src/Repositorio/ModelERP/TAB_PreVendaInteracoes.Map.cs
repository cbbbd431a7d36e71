/*
 * Binds the TAB_PreVendaInteracoes entity to its same-named table for Entity Framework, with Cod
 * as key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_PreVendaInteracoesMap : EntityTypeConfiguration<TAB_PreVendaInteracoes>
    {
        public TAB_PreVendaInteracoesMap()
        {
            this.ToTable("TAB_PreVendaInteracoes");
            this.HasKey(s => s.Cod);
        }
    }
}
