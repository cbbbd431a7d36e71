using System.Data.Entity;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// The ERP's context: every table of the model (see ContextERP) plus the settings and the user
    /// the rules read from it. It opens the connection string named DataBaseEntities.
    /// </summary>
    public partial class DataBaseEntities : ContextERP
    {
        private TAB_ConfiguradorGeral _confGeral;

        static DataBaseEntities()
        {
            Database.SetInitializer<DataBaseEntities>(null);
        }

        public DataBaseEntities() : this(false) { }

        /// <summary>
        /// rotinaAutomatica: opened by a background job, outside a user's request.
        /// </summary>
        public DataBaseEntities(bool rotinaAutomatica) : base("name=DataBaseEntities")
        {
            RotinaAutomatica = rotinaAutomatica;
        }

        /// <summary>
        /// Opens the context on the given connection string.
        /// </summary>
        public DataBaseEntities(string connStr) : base(connStr) { }

        public bool RotinaAutomatica { get; private set; }

        /// <summary>
        /// Context of the audit database; when null the audit trail is kept in this context.
        /// </summary>
        public ContextAuditoria Auditoria { get; set; }

        /// <summary>
        /// The general settings (the one row of TAB_ConfiguradorGeral), read once per context.
        /// </summary>
        public TAB_ConfiguradorGeral ConfGeral
        {
            get
            {
                if (_confGeral == null)
                    _confGeral = Set<TAB_ConfiguradorGeral>().FirstOrDefault();
                return _confGeral;
            }
        }

        /// <summary>
        /// Code of the active user, written in the audit trail (0 when there is none).
        /// </summary>
        internal int CodUsuarioAuditoria()
        {
            int codUsuarios = 0;
            UsuarioAuditoria(ref codUsuarios);
            return codUsuarios;
        }

        partial void UsuarioAuditoria(ref int codUsuarios);

        /// <summary>
        /// Saves this context, then the audit entries of the audit context.
        /// </summary>
        public override int SaveChanges()
        {
            var total = base.SaveChanges();
            if (Auditoria != null)
                Auditoria.SaveChanges();
            return total;
        }
    }
}
