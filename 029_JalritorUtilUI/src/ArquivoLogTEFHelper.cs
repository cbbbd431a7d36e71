/*
 * Keeps a log of actions and errors in LogTEF.xml in the application's base directory, newest
 * entry first. Both public Salvar overloads pass into the private three-argument one. Under a
 * static lock, that overload reads the whole file into a list of Log, inserts the new entry at
 * index 0 and rewrites the full list. Any failure while reading, building or writing the log is
 * caught and dropped inside that method.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Xml.Serialization;
using Evvavex.Serialization.Xml;
using Evvavex.Util;
using Telerik.Web.UI;

namespace Jalritor.Util.UI
{
    public static class ArquivoLogTEFHelper
    {
        /// <summary>
        /// Serializes the read-insert-rewrite across threads of this process; without it, two
        /// concurrent saves could each read the same list and one entry would be lost.
        /// </summary>
        private static readonly object LockArquivo = new object();

        #region Métodos ********************************

        public static void Salvar(string Acao, Exception ex)
        {
            // A null exception writes nothing.
            if (ex != null)
            {
                string InnerException = string.Empty;
                if (ex.InnerException != null)
                    InnerException = ex.InnerException.ToString();

                Salvar(Acao, ex.Message, InnerException);
            }
        }

        public static void Salvar(string Acao, string Mensagem)
        {
            Salvar(Acao, Mensagem, string.Empty);
        }

        private static void Salvar(string Acao, string Mensagem, string InnerException)
        {
            try
            {
                lock (LockArquivo)
                {
                List<Log> Logs = null;
                var xml = XMLHelper.ReaderXML(AppDomain.CurrentDomain.BaseDirectory, "LogTEF.xml");
                if (xml != null)
                    Logs = xml.Deserialize<List<Log>>();

                // A missing file or one that deserializes to null starts a new, empty list.
                if (Logs == null)
                    Logs = new List<Log>();

                Log Novo = new Log();
                Novo.Data = FormatHelper.DataHora(FormatHelper.FormatHoraMinuto.DiaHoraMinutoSegundoDDMMYYYYHHMMSSNotSpace);
                Novo.Acao = Acao;
                Novo.Message = Mensagem;
                Novo.InnerException = InnerException;

                Logs.Insert(0, Novo);

                XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                // The empty prefix and namespace keep the default xsi/xsd declarations off the
                // root element.
                ns.Add("", "");
                xml = Logs.Serialize(ns);
                XMLHelper.SaveXML(xml, AppDomain.CurrentDomain.BaseDirectory, "LogTEF.xml", false);
                }
            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region Classes

        [XmlRoot]
        public class Log
        {
            public string Data { get; set; }
            public string Acao { get; set; }
            public string Message { get; set; }
            public string InnerException { get; set; }
        }
        #endregion
    }
}
