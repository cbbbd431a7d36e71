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
        private TAB_ConfiguradorGraos _confGraos;
        private TAB_PreVendaConfigurador _confPreVenda;
        private TAB_ConfiguradorSenhaUsuario _confSenhaUsuario;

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

        private System.Web.HttpContext _context;

        /// <summary>
        /// The web request the context serves (the current one unless another was given); its
        /// Server maps the site's paths.
        /// </summary>
        public System.Web.HttpContext Context
        {
            get { return _context ?? System.Web.HttpContext.Current; }
            set { _context = value; }
        }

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
        /// The grain settings (the row of TAB_ConfiguradorGraos), read once per context.
        /// </summary>
        public TAB_ConfiguradorGraos ConfGraos
        {
            get
            {
                if (_confGraos == null)
                    _confGraos = Set<TAB_ConfiguradorGraos>().FirstOrDefault();
                return _confGraos;
            }
        }

        /// <summary>
        /// The pre-sale settings (the row of TAB_PreVendaConfigurador), read once per context.
        /// </summary>
        public TAB_PreVendaConfigurador ConfPreVenda
        {
            get
            {
                if (_confPreVenda == null)
                    _confPreVenda = Set<TAB_PreVendaConfigurador>().FirstOrDefault();
                return _confPreVenda;
            }
        }

        /// <summary>
        /// The password rules (the row of TAB_ConfiguradorSenhaUsuario), read once per context.
        /// </summary>
        public TAB_ConfiguradorSenhaUsuario ConfSenhaUsuario
        {
            get
            {
                if (_confSenhaUsuario == null)
                    _confSenhaUsuario = Set<TAB_ConfiguradorSenhaUsuario>().FirstOrDefault();
                return _confSenhaUsuario;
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
        /// Runs a query given as text on this context's connection (inside its transaction, if
        /// one is open), with the given parameters, and returns its rows in a DataTable named nomeTabela.
        /// </summary>
        public System.Data.DataTable GerarTabela(string sql, string nomeTabela, params System.Data.Common.DbParameter[] parametros)
        {
            var tabela = new System.Data.DataTable(nomeTabela);
            var conexao = Database.Connection;
            bool abrir = conexao.State != System.Data.ConnectionState.Open;
            if (abrir)
                conexao.Open();
            try
            {
                using (var comando = conexao.CreateCommand())
                {
                    comando.CommandText = sql;
                    comando.Parameters.AddRange(parametros);
                    if (Database.CurrentTransaction != null)
                        comando.Transaction = Database.CurrentTransaction.UnderlyingTransaction;
                    using (var leitor = comando.ExecuteReader())
                        tabela.Load(leitor);
                }
            }
            finally
            {
                if (abrir)
                    conexao.Close();
            }
            return tabela;
        }

        /// <summary>
        /// The column campo of the first row, as text ("" when there is no row or the value is
        /// null): of consultaSQL when one is given, else of "SELECT campo FROM tabela" followed by
        /// filtroAdicional or, without it, by "WHERE campoChave = chave" (chave as a parameter).
        /// A failing query gives "Erro: " and its message.
        /// </summary>
        public string PegaCampo(string tabela, string campo, string chave, string filtroAdicional = "", string campoChave = "Cod", string consultaSQL = "")
        {
            var conexao = Database.Connection;
            bool abrir = conexao.State != System.Data.ConnectionState.Open;
            try
            {
                if (abrir)
                    conexao.Open();
                using (var comando = conexao.CreateCommand())
                {
                    if (!string.IsNullOrEmpty(consultaSQL))
                        comando.CommandText = consultaSQL;
                    else if (!string.IsNullOrEmpty(filtroAdicional))
                        comando.CommandText = " Set dateformat dmy; SELECT " + campo + " FROM " + tabela + " " + filtroAdicional;
                    else
                    {
                        comando.CommandText = " Set dateformat dmy; SELECT " + campo + " FROM " + tabela + " WHERE " + campoChave + " = @Chave";
                        var parametro = comando.CreateParameter();
                        parametro.ParameterName = "@Chave";
                        parametro.Value = chave ?? string.Empty;
                        comando.Parameters.Add(parametro);
                    }
                    if (Database.CurrentTransaction != null)
                        comando.Transaction = Database.CurrentTransaction.UnderlyingTransaction;
                    using (var leitor = comando.ExecuteReader())
                    {
                        if (!leitor.Read())
                            return string.Empty;
                        var valor = leitor[campo];
                        return valor == null || valor is System.DBNull ? string.Empty : System.Convert.ToString(valor);
                    }
                }
            }
            catch (System.Exception ex)
            {
                return "Erro: " + ex.Message;
            }
            finally
            {
                if (abrir)
                    conexao.Close();
            }
        }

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
