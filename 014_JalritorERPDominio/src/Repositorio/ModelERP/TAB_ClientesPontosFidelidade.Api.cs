// Members of TAB_ClientesPontosFidelidade that the mobile API's customers read (the loyalty points
// still valid today); the map leaves them to EF's conventions.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ClientesPontosFidelidade
    {
        public DateTime? DataLiberacao { get; set; }
        public DateTime? DataExpiracao { get; set; }
        /// <summary>
        /// "C" for points credited.
        /// </summary>
        public string Tipo { get; set; }
        /// <summary>
        /// "N" while the points are in force.
        /// </summary>
        public string Situacao { get; set; }
    }
}
