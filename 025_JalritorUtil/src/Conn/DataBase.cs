namespace Jalritor.Util.Conn
{
    /// <summary>
    /// One database of the connection file, with its audit database and the client it belongs to.
    /// </summary>
    public class DataBase
    {
        public int Cod { get; set; }

        public string DataBaseName { get; set; }

        /// <summary>
        /// Empty until the updater derives it ("{DataBaseName}Auditoria") and writes it back.
        /// </summary>
        public string DataBaseAuditName { get; set; }

        public string Serial { get; set; }

        public int CodigoCliente { get; set; }

        public bool UtilizarRotinasAutomaticas { get; set; }
    }
}
