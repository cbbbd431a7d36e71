/*
 * Error log record holding a message, a stack trace and a timestamp, optionally tied to a user.
 */
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_Erros
    {
        public long Cod { get; set; }
        public string Descricao { get; set; }
        public string StackTrace { get; set; }
        public DateTime Data { get; set; }
        /// <summary>
        /// Nullable, so an error can be stored with no user.
        /// </summary>
        public int? CodUsuarios { get; set; }

        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
    }
}
