/*
 * Maps TAB_UsuariosSetores to its table keyed by Cod; no column or relationship settings are
 * added.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_UsuariosSetoresMap : EntityTypeConfiguration<TAB_UsuariosSetores>
    {
        public TAB_UsuariosSetoresMap()
        {
            ToTable("TAB_UsuariosSetores");
            HasKey(s => s.Cod);


        }
    }
}
