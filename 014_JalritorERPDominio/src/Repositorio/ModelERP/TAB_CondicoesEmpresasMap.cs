/*
 * Tells Entity Framework 6 to store TAB_CondicoesEmpresas rows in the table of the same name, with
 * Cod as the primary key.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_CondicoesEmpresasMap : EntityTypeConfiguration<TAB_CondicoesEmpresas>
    {
        public TAB_CondicoesEmpresasMap()
        {
            ToTable("TAB_CondicoesEmpresas");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
