/*
 * Maps the TAB_GerencialClientes entity onto the table of the same name in Entity Framework 6,
 * with Cod as its single-column primary key.
 */
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_GerencialClientesMap : EntityTypeConfiguration<TAB_GerencialClientes>
    {
        public TAB_GerencialClientesMap()
        {
            ToTable("TAB_GerencialClientes");
            HasKey(s => new { s.Cod });
            
            
        }
    }
}
