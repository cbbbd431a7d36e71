// Messages of the provider's ABRASF service (WSDL): the header and the layout XML go as text,
// the answer comes back in outputXML.
namespace Jalritor.NFS_e.NFSe_Services_WebISS_2_02
{
    [System.ServiceModel.MessageContract(WrapperName = "CancelarNfseRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class CancelarNfseRequest
    {
        /// <summary>
        /// Namespace "" leaves the header element unqualified inside the wrapper, which itself sits
        /// in the nfse.abrasf.org.br namespace; Order 0 sends it first.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        /// <summary>
        /// The request XML travels as string text, so XmlSerializer escapes its angle brackets
        /// instead of embedding it as child elements.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "CancelarNfseResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class CancelarNfseResponse
    {
        /// <summary>
        /// The reply XML arrives as escaped text and is unescaped back into this string; it is not
        /// parsed here.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarLoteRpsRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarLoteRpsRequest
    {
        /// <summary>
        /// Same two-part layout as CancelarNfseRequest, inside a ConsultarLoteRpsRequest wrapper.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarLoteRpsResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarLoteRpsResponse
    {
        /// <summary>
        /// The answer text is read from outputXML inside the ConsultarLoteRpsResponse wrapper.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorFaixaRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfsePorFaixaRequest
    {
        /// <summary>
        /// ConsultarNfsePorFaixaRequest wrapper, with the header first and the data second, both
        /// unqualified.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorFaixaResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfsePorFaixaResponse
    {
        /// <summary>
        /// The range query's reply is read from outputXML, like every response class in this file.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorRpsRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfsePorRpsRequest
    {
        /// <summary>
        /// ConsultarNfsePorRpsRequest wrapper. The order of nfseCabecMsg and nfseDadosMsg on the
        /// wire is fixed by the Order values.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorRpsResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfsePorRpsResponse
    {
        /// <summary>
        /// The answer to ConsultarNfsePorRps comes back as text under the
        /// ConsultarNfsePorRpsResponse wrapper.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfseServicoPrestadoRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfseServicoPrestadoRequest
    {
        /// <summary>
        /// ConsultarNfseServicoPrestadoRequest wrapper around the same header and data pair.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfseServicoPrestadoResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfseServicoPrestadoResponse
    {
        /// <summary>
        /// Changing a WrapperName or WrapperNamespace here changes the element the reply must carry
        /// for outputXML to be filled.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfseServicoTomadoRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfseServicoTomadoRequest
    {
        /// <summary>
        /// ConsultarNfseServicoTomadoRequest wrapper around the same header and data pair.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfseServicoTomadoResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class ConsultarNfseServicoTomadoResponse
    {
        /// <summary>
        /// The reply to the ConsultarNfseServicoTomado query, under
        /// ConsultarNfseServicoTomadoResponse.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "GerarNfseRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class GerarNfseRequest
    {
        /// <summary>
        /// GerarNfseRequest wrapper, with the header and data strings in the same order as the
        /// other requests.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "GerarNfseResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class GerarNfseResponse
    {
        /// <summary>
        /// The answer to GerarNfse as XML text in outputXML.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class RecepcionarLoteRpsRequest
    {
        /// <summary>
        /// RecepcionarLoteRpsRequest wrapper; the batch XML goes in nfseDadosMsg.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class RecepcionarLoteRpsResponse
    {
        /// <summary>
        /// The reply to RecepcionarLoteRps, read as text from outputXML.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsSincronoRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class RecepcionarLoteRpsSincronoRequest
    {
        /// <summary>
        /// RecepcionarLoteRpsSincronoRequest wrapper. Its wrapper name differs from
        /// RecepcionarLoteRpsRequest; its fields do not.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsSincronoResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class RecepcionarLoteRpsSincronoResponse
    {
        /// <summary>
        /// The reply to RecepcionarLoteRpsSincrono, with its text in outputXML.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "SubstituirNfseRequest", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class SubstituirNfseRequest
    {
        /// <summary>
        /// SubstituirNfseRequest wrapper around the same header and data pair.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string nfseCabecMsg;

        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 1)]
        public string nfseDadosMsg;
    }

    [System.ServiceModel.MessageContract(WrapperName = "SubstituirNfseResponse", WrapperNamespace = "http://nfse.abrasf.org.br", IsWrapped = true)]
    public partial class SubstituirNfseResponse
    {
        /// <summary>
        /// The reply to SubstituirNfse, read from outputXML under the SubstituirNfseResponse
        /// wrapper.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "", Order = 0)]
        public string outputXML;
    }

}
