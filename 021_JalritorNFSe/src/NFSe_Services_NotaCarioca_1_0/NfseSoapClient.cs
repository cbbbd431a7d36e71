// Messages and client of the provider's service (svcutil style): each operation sends the layout XML
// as inputXML and answers in outputXML.
namespace Jalritor.NFS_e.NFSe_Services_NotaCarioca_1_0
{
    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfseRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarNfseRequest
    {
        /// <summary>
        /// With IsWrapped true, the body is a ConsultarNfseRequest element in the
        /// notacarioca.rio.gov.br namespace holding one inputXML child in that same namespace. The
        /// layout XML travels as string content, so its markup is escaped as text rather than
        /// nested as elements.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfseResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarNfseResponse
    {
        /// <summary>
        /// outputXML is read from the single child of the ConsultarNfseResponse wrapper; its markup
        /// arrives as text, and the caller must parse it separately to get the layout response.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorRpsRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarNfsePorRpsRequest
    {
        /// <summary>
        /// The body shape is the same as ConsultarNfseRequest; only the wrapper element name
        /// differs.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarNfsePorRpsResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarNfsePorRpsResponse
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarLoteRpsRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarLoteRpsRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarLoteRpsResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarLoteRpsResponse
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarSituacaoLoteRpsRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarSituacaoLoteRpsRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "ConsultarSituacaoLoteRpsResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class ConsultarSituacaoLoteRpsResponse
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class RecepcionarLoteRpsRequest
    {
        /// <summary>
        /// The batch XML for RecepcionarLoteRps is sent as escaped text in inputXML, in the same
        /// way as the query requests.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "RecepcionarLoteRpsResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class RecepcionarLoteRpsResponse
    {
        /// <summary>
        /// The reply to the batch send comes back as text in outputXML under the
        /// RecepcionarLoteRpsResponse wrapper.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "CancelarNfseRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class CancelarNfseRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "CancelarNfseResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class CancelarNfseResponse
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "GerarNfseRequest", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class GerarNfseRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string inputXML;
    }

    [System.ServiceModel.MessageContract(WrapperName = "GerarNfseResponse", WrapperNamespace = "http://notacarioca.rio.gov.br/", IsWrapped = true)]
    public partial class GerarNfseResponse
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://notacarioca.rio.gov.br/", Order = 0)]
        public string outputXML;
    }

    public partial class NfseSoapClient : System.ServiceModel.ClientBase<NfseSoap>, NfseSoap
    {
        /// <summary>
        /// The caller supplies the binding and endpoint address, and ClientBase builds the NfseSoap
        /// channel from them.
        /// </summary>
        public NfseSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// This explicit implementation of the message-contract form of the operation is not part
        /// of the class's public surface. It can only be reached through an NfseSoap reference, and
        /// it forwards the request to the channel as is.
        /// </summary>
        ConsultarNfseResponse NfseSoap.ConsultarNfse(ConsultarNfseRequest request)
        {
            return base.Channel.ConsultarNfse(request);
        }

        /// <summary>
        /// The public string form wraps inputXML in a new request contract, calls the explicit
        /// implementation and returns outputXML. That value is null if the response carried no
        /// outputXML element.
        /// </summary>
        public string ConsultarNfse(string inputXML)
        {
            // The cast to NfseSoap is needed because the request-typed overload exists only as an
            // explicit interface member; without the cast it is not visible and the call would not
            // compile.
            return ((NfseSoap)this).ConsultarNfse(new ConsultarNfseRequest { inputXML = inputXML }).outputXML;
        }

        ConsultarNfsePorRpsResponse NfseSoap.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request)
        {
            return base.Channel.ConsultarNfsePorRps(request);
        }

        /// <summary>
        /// Same pattern as ConsultarNfse: a new request object is built on each call, and nothing
        /// is kept between calls.
        /// </summary>
        public string ConsultarNfsePorRps(string inputXML)
        {
            return ((NfseSoap)this).ConsultarNfsePorRps(new ConsultarNfsePorRpsRequest { inputXML = inputXML }).outputXML;
        }

        ConsultarLoteRpsResponse NfseSoap.ConsultarLoteRps(ConsultarLoteRpsRequest request)
        {
            return base.Channel.ConsultarLoteRps(request);
        }

        public string ConsultarLoteRps(string inputXML)
        {
            return ((NfseSoap)this).ConsultarLoteRps(new ConsultarLoteRpsRequest { inputXML = inputXML }).outputXML;
        }

        ConsultarSituacaoLoteRpsResponse NfseSoap.ConsultarSituacaoLoteRps(ConsultarSituacaoLoteRpsRequest request)
        {
            return base.Channel.ConsultarSituacaoLoteRps(request);
        }

        /// <summary>
        /// Wraps inputXML in a ConsultarSituacaoLoteRpsRequest and returns only the outputXML text
        /// of the answer.
        /// </summary>
        public string ConsultarSituacaoLoteRps(string inputXML)
        {
            return ((NfseSoap)this).ConsultarSituacaoLoteRps(new ConsultarSituacaoLoteRpsRequest { inputXML = inputXML }).outputXML;
        }

        RecepcionarLoteRpsResponse NfseSoap.RecepcionarLoteRps(RecepcionarLoteRpsRequest request)
        {
            return base.Channel.RecepcionarLoteRps(request);
        }

        /// <summary>
        /// The batch send uses the same wrap, call and unwrap sequence; the batch XML must already
        /// be complete, because it is passed through as one string.
        /// </summary>
        public string RecepcionarLoteRps(string inputXML)
        {
            return ((NfseSoap)this).RecepcionarLoteRps(new RecepcionarLoteRpsRequest { inputXML = inputXML }).outputXML;
        }

        CancelarNfseResponse NfseSoap.CancelarNfse(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfse(request);
        }

        /// <summary>
        /// Cancellation uses the same sequence: a CancelarNfseRequest goes out and the
        /// CancelarNfseResponse text comes back.
        /// </summary>
        public string CancelarNfse(string inputXML)
        {
            return ((NfseSoap)this).CancelarNfse(new CancelarNfseRequest { inputXML = inputXML }).outputXML;
        }

        GerarNfseResponse NfseSoap.GerarNfse(GerarNfseRequest request)
        {
            return base.Channel.GerarNfse(request);
        }

        /// <summary>
        /// GerarNfse is the last operation to follow this sequence.
        /// </summary>
        public string GerarNfse(string inputXML)
        {
            // The cast routes the call through the explicit GerarNfse implementation, and only
            // outputXML is returned to the caller.
            return ((NfseSoap)this).GerarNfse(new GerarNfseRequest { inputXML = inputXML }).outputXML;
        }

    }
}
