/*
 * Gives Entity Framework 6 the mapping of TAB_EmpresasNaturezaOperacao to the table of the same
 * name, using Cod alone as the primary key.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_EmpresasNaturezaOperacaoMap : EntityTypeConfiguration<TAB_EmpresasNaturezaOperacao>
    {
        public TAB_EmpresasNaturezaOperacaoMap()
        {
            ToTable("TAB_EmpresasNaturezaOperacao");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
