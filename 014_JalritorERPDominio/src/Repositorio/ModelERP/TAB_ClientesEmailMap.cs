/*
 * Entity Framework mapping that binds TAB_ClientesEmail to its same-named table with Cod as
 * primary key. Every other property follows default conventions.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_ClientesEmailMap : EntityTypeConfiguration<TAB_ClientesEmail>
    {
        public TAB_ClientesEmailMap()
        {
            ToTable("TAB_ClientesEmail");
            HasKey(s => s.Cod);
        }
    }
}
