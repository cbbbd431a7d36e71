// Message contracts of the provider's service (svcutil style), as its client fills and reads them.
namespace Jalritor.NFS_e.NFSe_Services_EL_2_04
{
    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class CancelarNfseRequest
    {
        /// <summary>
        /// Because IsWrapped is false, no extra element surrounds the body. This field alone is the
        /// SOAP body's content: an element named CancelarNfse in the ABRASF namespace, with
        /// contents taken from the CancelarNfse body class.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public CancelarNfse CancelarNfse;

        /// <summary>
        /// Empty constructor; nothing here fills the CancelarNfse field, so the caller sets it
        /// afterwards.
        /// </summary>
        public CancelarNfseRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class CancelarNfseResponse1
    {
        /// <summary>
        /// The answer is held as object, not as the CancelarNfseResponse body class, so no Resposta
        /// or outputXML mapping is applied to it here. Whatever is deserialized has to be inspected
        /// by its runtime type. The suffix 1 is needed because CancelarNfseResponse already names
        /// the body class in this namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object CancelarNfseResponse;

        public CancelarNfseResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarLoteRpsRequest
    {
        /// <summary>
        /// The lot query uses the same unwrapped layout: the body is one ConsultarLoteRps element
        /// holding ConsultarLoteRpsRequest.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public ConsultarLoteRps ConsultarLoteRps;

        public ConsultarLoteRpsRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarLoteRpsResponse1
    {
        /// <summary>
        /// As in every *Response1 message here, the body element is read into an object field. Its
        /// name must still equal the field name, ConsultarLoteRpsResponse, in the ABRASF namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object ConsultarLoteRpsResponse;

        public ConsultarLoteRpsResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfsePorFaixaRequest
    {
        /// <summary>
        /// For the range query, the body element is ConsultarNfsePorFaixa containing
        /// ConsultarNfsePorFaixaRequest, whose header and data strings are sent as escaped text.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public ConsultarNfsePorFaixa ConsultarNfsePorFaixa;

        public ConsultarNfsePorFaixaRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfsePorFaixaResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object ConsultarNfsePorFaixaResponse;

        public ConsultarNfsePorFaixaResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfsePorRpsRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public ConsultarNfsePorRps ConsultarNfsePorRps;

        public ConsultarNfsePorRpsRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfsePorRpsResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object ConsultarNfsePorRpsResponse;

        public ConsultarNfsePorRpsResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class RecepcionarLoteRpsRequest
    {
        /// <summary>
        /// Like every request here, this message declares only one body field and no SOAP header
        /// members, so the SOAP Header carries only what the binding adds.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public RecepcionarLoteRps RecepcionarLoteRps;

        public RecepcionarLoteRpsRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class RecepcionarLoteRpsResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object RecepcionarLoteRpsResponse;

        public RecepcionarLoteRpsResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class GerarNfseRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public GerarNfse GerarNfse;

        public GerarNfseRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class GerarNfseResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object GerarNfseResponse;

        public GerarNfseResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class SubstituirNfseRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public SubstituirNfse SubstituirNfse;

        public SubstituirNfseRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class SubstituirNfseResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object SubstituirNfseResponse;

        public SubstituirNfseResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfseServicoPrestadoRequest
    {
        /// <summary>
        /// The service-provided and service-taken queries follow the same pattern. Each request
        /// field's type is the body class of the same name.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public ConsultarNfseServicoPrestado ConsultarNfseServicoPrestado;

        public ConsultarNfseServicoPrestadoRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfseServicoPrestadoResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object ConsultarNfseServicoPrestadoResponse;

        public ConsultarNfseServicoPrestadoResponse1()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfseServicoTomadoRequest
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public ConsultarNfseServicoTomado ConsultarNfseServicoTomado;

        public ConsultarNfseServicoTomadoRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(IsWrapped = false)]
    public partial class ConsultarNfseServicoTomadoResponse1
    {
        [System.ServiceModel.MessageBodyMember(Namespace = "http://nfse.abrasf.org.br", Order = 0)]
        public object ConsultarNfseServicoTomadoResponse;

        /// <summary>
        /// Empty constructor: the field starts null and is set only from the received message.
        /// </summary>
        public ConsultarNfseServicoTomadoResponse1()
        {
        }
    }

}
