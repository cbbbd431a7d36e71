/*
 * Maps TAB_AlertasDestinatarios to the table of the same name and identifies each row by its Cod
 * property alone.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_AlertasDestinatariosMap : EntityTypeConfiguration<TAB_AlertasDestinatarios>
    {
        public TAB_AlertasDestinatariosMap()
        {
            this.ToTable("TAB_AlertasDestinatarios");
            this.HasKey(s => s.Cod);

        }
    }
}
