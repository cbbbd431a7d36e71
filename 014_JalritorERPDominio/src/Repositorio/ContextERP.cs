/*
 * Declares a serializable partial Context subclass whose only constructor forwards a connection
 * string to its base.
 */
using Jalritor.Util.Repositorio.Context;

namespace Jalritor.ERP.Dominio.Repositorio
{
    [System.Serializable]
    public partial class ContextERP : Context
    {
        public ContextERP(string connStr) : base(connStr) { }
    }
}
