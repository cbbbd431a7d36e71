/*
 * JSON shape of the history reply: a data list of activities with ids, file, activity text, time
 * and type. ConsultarDocumentoHistorico reads only activity and time.
 */
using System.Collections.Generic;
namespace Jalritor.Integracoes.PlugSign.Documentos.Model
{
    public class DocumentoHistoricoRetorno
    {
        public List<Activity> data { get; set; }
    }

    public class Activity
    {
        public int id { get; set; }
        public int company { get; set; }
        public string file { get; set; }
        public string activity { get; set; }
        public string time { get; set; }
        public string type { get; set; }
    }

}
