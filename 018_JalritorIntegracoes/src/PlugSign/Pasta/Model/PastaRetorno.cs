/*
 * Folder list reply, where each Data entry has a numeric id and folder holds the folder's name.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.PlugSign.Pasta.Model
{




    public class PastaRetorno
    {
        public List<Data> Data { get; set; }
    }
    public class Data
    {
        public int id { get; set; }
        public string folder { get; set; }
    }

}
