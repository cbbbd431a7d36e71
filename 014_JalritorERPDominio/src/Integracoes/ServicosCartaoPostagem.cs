/*
 * Property bag describing one service tied to a postage card: a text code, a long ID, a
 * description and two flags.
 */
using System.Xml.Serialization;
 
namespace Jalritor.ERP.Dominio.Integracoes
{
    namespace Sigep.Entidades
    {
        public class ServicosCartaoPostagem
        {
            public string Codigo { get; set; }

            public long ID { get; set; }
            
            public string Descricao {get; set;}

            public bool ObrigaValorACobrar{get; set;}

            public bool Status { get; set; }

        }
    }
}
