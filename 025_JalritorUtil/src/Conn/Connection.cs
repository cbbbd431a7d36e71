using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace Jalritor.Util.Conn
{
    /// <summary>
    /// The ERP's connection file: one SQL Server (Server, User, Password) and the databases on it
    /// that the updater and the ERP work on. It is kept as XML in DiretorioConn.
    /// </summary>
    [XmlRoot("Connection")]
    public class Connection
    {
        public const string NomeArquivoConn = "conn.xml";

        public string Server { get; set; }

        public string User { get; set; }

        public string Password { get; set; }

        public List<DataBase> DataBase { get; set; } = new List<DataBase>();

        /// <summary>
        /// Folder of the connection file; the application's base folder unless a caller (the setup)
        /// sets another.
        /// </summary>
        [XmlIgnore]
        public string DiretorioConn { get; set; } = AppDomain.CurrentDomain.BaseDirectory;

        [XmlIgnore]
        public string CaminhoArquivoConn => Path.Combine(DiretorioConn ?? string.Empty, NomeArquivoConn);

        public bool VerificaExistenciaArquivoConn()
        {
            return File.Exists(CaminhoArquivoConn);
        }

        /// <summary>
        /// Loads the file into this instance. Without a file, the instance keeps no server and no
        /// database.
        /// </summary>
        public void Read()
        {
            if (!VerificaExistenciaArquivoConn())
                return;

            Connection lido;
            using (var stream = File.OpenRead(CaminhoArquivoConn))
                lido = (Connection)new XmlSerializer(typeof(Connection)).Deserialize(stream);

            Server = lido.Server;
            User = lido.User;
            Password = lido.Password;
            DataBase = lido.DataBase ?? new List<DataBase>();
        }

        public void Write()
        {
            Directory.CreateDirectory(DiretorioConn);

            using (var stream = File.Create(CaminhoArquivoConn))
                new XmlSerializer(typeof(Connection)).Serialize(stream, this);
        }
    }
}
