/*
 * Declares the WCF contract for the operations, the XmlSerializer types the replies are read into,
 * and a client that forwards each call to the channel. A caller builds AtendeClienteClient with
 * its own Binding and EndpointAddress, calls a method, and gets back what the XmlSerializer reads
 * from the SOAP reply; SOAP faults and transport failures come out of the call as WCF exceptions.
 * Requests are written and replies read purely by the element and type names in the attributes, so
 * those names must match the service's WSDL exactly.
 */
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Xml.Schema;
using System.Xml.Serialization;

// Client of the postal service's corporate web service (AtendeCliente, document/literal, unqualified
// parameters), with the operations and types the Sigep calls use.
namespace Jalritor.Integracoes.Sigep.AtendeClienteSigep
{
    /// <summary>
    /// Namespace sets the namespace of the operation's wrapper element. ConfigurationName only
    /// names the contract for an endpoint in a configuration file, which the constructor below does
    /// not read.
    /// </summary>
    [ServiceContract(Namespace = "http://cliente.bean.master.sigep.bsb.correios.com.br/", ConfigurationName = "AtendeClienteSigep.AtendeCliente")]
    [XmlSerializerFormat(Style = OperationFormatStyle.Document, Use = OperationFormatUse.Literal)]
    public interface AtendeCliente
    {
        /// <summary>
        /// An empty Action sends an empty SOAPAction header, and ReplyAction "*" accepts a reply
        /// whatever action it carries. The array is read from repeated unqualified "return"
        /// elements.
        /// </summary>
        [OperationContract(Action = "", ReplyAction = "*")]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        servicoERP[] buscaServicos([XmlElement(Form = XmlSchemaForm.Unqualified)] string idContrato, [XmlElement(Form = XmlSchemaForm.Unqualified)] string idCartaoPostagem, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha);

        /// <summary>
        /// Like buscaServicos, each string comes from one "return" element of the reply.
        /// </summary>
        [OperationContract(Action = "", ReplyAction = "*")]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        string[] buscaServicosXServicosAdicionais([XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha);

        /// <summary>
        /// The reply text is matched to statusCartao member names, so a state the enum lacks makes
        /// reading the reply fail.
        /// </summary>
        [OperationContract(Action = "", ReplyAction = "*")]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        statusCartao getStatusCartaoPostagem([XmlElement(Form = XmlSchemaForm.Unqualified)] string numeroCartaoPostagem, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha);

        [OperationContract(Action = "", ReplyAction = "*")]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        string verificaDisponibilidadeServico([XmlElement(Form = XmlSchemaForm.Unqualified)] int codAdministrativo, [XmlElement(Form = XmlSchemaForm.Unqualified)] string numeroServico, [XmlElement(Form = XmlSchemaForm.Unqualified)] string cepOrigem, [XmlElement(Form = XmlSchemaForm.Unqualified)] string cepDestino, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha);

        /// <summary>
        /// The reply is a single string, whatever quantity of labels is asked for.
        /// </summary>
        [OperationContract(Action = "", ReplyAction = "*")]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        string solicitaEtiquetas([XmlElement(Form = XmlSchemaForm.Unqualified)] string tipoDestinatario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string identificador, [XmlElement(Form = XmlSchemaForm.Unqualified)] long idServico, [XmlElement(Form = XmlSchemaForm.Unqualified)] int qtdEtiquetas, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha);

        /// <summary>
        /// Because the array parameter carries its own XmlElement name, each label is written as a
        /// separate listaEtiquetas element with no wrapping element. xml goes as text inside its
        /// element, so the serializer escapes its markup.
        /// </summary>
        [OperationContract(Action = "", ReplyAction = "*")]
        [return: XmlElement("return", Form = XmlSchemaForm.Unqualified)]
        long fechaPlpVariosServicos([XmlElement(Form = XmlSchemaForm.Unqualified)] string xml, [XmlElement(Form = XmlSchemaForm.Unqualified)] long idPlpCliente, [XmlElement(Form = XmlSchemaForm.Unqualified)] string cartaoPostagem, [XmlElement("listaEtiquetas", Form = XmlSchemaForm.Unqualified)] string[] listaEtiquetas, [XmlElement(Form = XmlSchemaForm.Unqualified)] string usuario, [XmlElement(Form = XmlSchemaForm.Unqualified)] string senha);
    }

    /// <summary>
    /// A service of the posting card's contract.
    /// </summary>
    [XmlType(Namespace = "http://cliente.bean.master.sigep.bsb.correios.com.br/")]
    public class servicoERP
    {
        /// <summary>
        /// Each property name is the element name read from the reply; renaming one leaves that
        /// value empty.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string codigo { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public string descricao { get; set; }

        /// <summary>
        /// A long, the same type solicitaEtiquetas takes as idServico.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public long id { get; set; }

        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public servicoSigep servicoSigep { get; set; }
    }

    [XmlType(Namespace = "http://cliente.bean.master.sigep.bsb.correios.com.br/")]
    public class servicoSigep
    {
        /// <summary>
        /// An absent element leaves false.
        /// </summary>
        [XmlElement(Form = XmlSchemaForm.Unqualified)]
        public bool exigeValorCobrar { get; set; }
    }

    /// <summary>
    /// State of a posting card; Desconhecido is the value before the service answers.
    /// </summary>
    [XmlType(Namespace = "http://cliente.bean.master.sigep.bsb.correios.com.br/")]
    public enum statusCartao
    {
        /// <summary>
        /// Read by its exact name from the reply text.
        /// </summary>
        Normal,
        Cancelado,
        [XmlIgnore]
        Desconhecido
    }

    /// <summary>
    /// Each method passes its arguments unchanged to Channel, the proxy ClientBase creates for the
    /// contract; the channel opens on first use, and closing or aborting the client is left to the
    /// caller.
    /// </summary>
    public class AtendeClienteClient : ClientBase<AtendeCliente>, AtendeCliente
    {
        /// <summary>
        /// Both binding and address come from the caller; an https address needs a binding with
        /// transport security, or the channel refuses the scheme.
        /// </summary>
        public AtendeClienteClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        public servicoERP[] buscaServicos(string idContrato, string idCartaoPostagem, string usuario, string senha)
        {
            return Channel.buscaServicos(idContrato, idCartaoPostagem, usuario, senha);
        }

        public string[] buscaServicosXServicosAdicionais(string usuario, string senha)
        {
            return Channel.buscaServicosXServicosAdicionais(usuario, senha);
        }

        public statusCartao getStatusCartaoPostagem(string numeroCartaoPostagem, string usuario, string senha)
        {
            return Channel.getStatusCartaoPostagem(numeroCartaoPostagem, usuario, senha);
        }

        public string verificaDisponibilidadeServico(int codAdministrativo, string numeroServico, string cepOrigem, string cepDestino, string usuario, string senha)
        {
            return Channel.verificaDisponibilidadeServico(codAdministrativo, numeroServico, cepOrigem, cepDestino, usuario, senha);
        }

        public string solicitaEtiquetas(string tipoDestinatario, string identificador, long idServico, int qtdEtiquetas, string usuario, string senha)
        {
            return Channel.solicitaEtiquetas(tipoDestinatario, identificador, idServico, qtdEtiquetas, usuario, senha);
        }

        /// <summary>
        /// The long the service answers is returned as it comes.
        /// </summary>
        public long fechaPlpVariosServicos(string xml, long idPlpCliente, string cartaoPostagem, string[] listaEtiquetas, string usuario, string senha)
        {
            return Channel.fechaPlpVariosServicos(xml, idPlpCliente, cartaoPostagem, listaEtiquetas, usuario, senha);
        }
    }
}
