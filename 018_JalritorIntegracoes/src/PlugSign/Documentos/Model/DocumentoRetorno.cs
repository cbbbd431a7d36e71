/*
 * JSON shape of the /docs reply read by ConsultarDocumento, which is a Data list of document
 * entries plus a Message. ConsultarDocumento uses id, name, document_key, status, download and
 * folder.id from each entry.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.PlugSign.Documentos.Model
{ 
    public class DocumentoRetorno
    {
        public List<Data> Data { get; set; }
        public string Message { get; set; }
    }

    public class Data
    {
        public int id { get; set; }
        public string name { get; set; }
        public string file_name { get; set; }
        public string extension { get; set; }
        public int size { get; set; }
        public string status { get; set; }
        public string document_key { get; set; }
        public string edited { get; set; }
        /// <summary>
        /// is_template and edited are kept as strings as the API sends them, not as booleans.
        /// </summary>
        public string is_template { get; set; }
        /// <summary>
        /// Typed as object, so any JSON shape for the template fields is accepted.
        /// </summary>
        public object template_fields { get; set; }
        public string accessibility { get; set; }
        public string departments { get; set; }
        /// <summary>
        /// Nested folder object; its id becomes the entity's IdPasta.
        /// </summary>
        public Folder folder { get; set; }
        public UploadedBy uploaded_by { get; set; }
        public string uploaded_on { get; set; }
        public string download { get; set; }
        public List<string> tags { get; set; }
    }

    public class Folder
    {
        public int id { get; set; }
        public string folder_name { get; set; }
        public string accessibility { get; set; }
        public string created_on { get; set; }
    }

    public class UploadedBy
    {
        public string name { get; set; }
        public string last_name { get; set; }
    }

}
