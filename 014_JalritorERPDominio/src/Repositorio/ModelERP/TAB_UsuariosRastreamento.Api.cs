// Members of TAB_UsuariosRastreamento that the mobile API's user tracking reads and writes; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_UsuariosRastreamento
    {
        /// <summary>
        /// When the device recorded the position.
        /// </summary>
        public DateTime Data { get; set; }
    }
}
