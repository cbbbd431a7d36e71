using System.Data.Entity;

namespace Jalritor.Util.Repositorio.Context
{
    /// <summary>
    /// Shared base of the ERP's Entity Framework contexts: a DbContext opened on the connection
    /// string (or connection string name) it is given.
    /// </summary>
    public class Context : DbContext
    {
        public Context(string connStr) : base(connStr) { }
    }
}
