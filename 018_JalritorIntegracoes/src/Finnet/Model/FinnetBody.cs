/*
 * One Body class per operation, each wrapping the shared DadosRequisicao under a dotted element
 * name such as webservice.ListarArquivos. Namespace = "" writes that element with no namespace,
 * although the enclosing envelope uses the SOAP envelope namespace.
 */
using System.Xml.Serialization;

namespace Jalritor.Integracoes.Finnet.Model
{
    public class FinnetBody
    {
        public class EnviarArquivosBody
        {
            [XmlElement("webservice.EnviarArquivos", Namespace = "")]
            public DadosRequisicao webserviceEnviarArquivos { get; set; }
        }

        public class ListarArquivosBody
        {
            [XmlElement("webservice.ListarArquivos", Namespace = "")]
            public DadosRequisicao webserviceListarArquivos { get; set; }
        }

        public class ReceberArquivosBody
        {
            [XmlElement("webservice.ReceberArquivos", Namespace = "")]
            public DadosRequisicao webserviceReceberArquivos { get; set; }
        }

        public class ConfirmarArquivosBody
        {
            [XmlElement("webservice.ConfirmarArquivos", Namespace = "")]
            public DadosRequisicao webserviceConfirmarArquivos { get; set; }
        }
    }
}
