// Message contracts of the provider's service (svcutil style), as its client fills and reads them.
namespace Jalritor.NFS_e.NFSe_Services_IssDSF_1_0
{
    [System.ServiceModel.MessageContract(WrapperName = "consultarSequencialRps", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarSequencialRpsRequest
    {
        /// <summary>
        /// The only body member. With no Name set, the field name becomes the child element inside
        /// the consultarSequencialRps wrapper, so renaming the field changes the request on the
        /// wire.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        /// <summary>
        /// Parameterless and empty, so a new request has mensagemXml null until the caller assigns
        /// the XML text.
        /// </summary>
        public consultarSequencialRpsRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarSequencialRpsResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarSequencialRpsResponse
    {
        /// <summary>
        /// The reply is matched by element name and namespace. The service's return element must be
        /// named exactly consultarSequencialRpsReturn for this field to be filled.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string consultarSequencialRpsReturn;

        /// <summary>
        /// WCF creates the response through this parameterless constructor and then reads the reply
        /// body into the field.
        /// </summary>
        public consultarSequencialRpsResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "enviarSincrono", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class enviarSincronoRequest
    {
        /// <summary>
        /// Same shape as consultarSequencialRpsRequest. The XML document travels as a string, so
        /// its markup is escaped as text inside the enviarSincrono wrapper rather than embedded as
        /// child elements.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        public enviarSincronoRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "enviarSincronoResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class enviarSincronoResponse
    {
        /// <summary>
        /// Holds the whole reply as one string. Any XML inside it is not parsed here and is left to
        /// the caller.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string enviarSincronoReturn;

        public enviarSincronoResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "enviar", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class enviarRequest
    {
        /// <summary>
        /// enviar and enviarSincrono use different wrapper names. Their request classes cannot be
        /// shared even though their fields match.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        public enviarRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "enviarResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class enviarResponse
    {
        /// <summary>
        /// The field name enviarReturn is the element name expected in the reply. Renaming it
        /// changes which element is read.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string enviarReturn;

        public enviarResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarLote", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarLoteRequest
    {
        /// <summary>
        /// The consultarLote wrapper carries this single string as the whole operation input.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        public consultarLoteRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarLoteResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarLoteResponse
    {
        /// <summary>
        /// Filled only from an element named consultarLoteReturn in the shared namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string consultarLoteReturn;

        public consultarLoteResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNota", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarNotaRequest
    {
        /// <summary>
        /// Same single mensagemXml member at Order 0. Only the wrapper name consultarNota tells
        /// this operation apart.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        public consultarNotaRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNotaResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarNotaResponse
    {
        /// <summary>
        /// Reply text for consultarNota, read as an unparsed string.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string consultarNotaReturn;

        public consultarNotaResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "cancelar", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class cancelarRequest
    {
        /// <summary>
        /// The cancelar wrapper, with the same one-string body as the other requests in this
        /// namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        public cancelarRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "cancelarResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class cancelarResponse
    {
        /// <summary>
        /// Read from the cancelarReturn element. The caller parses whatever XML it holds.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string cancelarReturn;

        public cancelarResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNFSeRps", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarNFSeRpsRequest
    {
        /// <summary>
        /// The consultarNFSeRps wrapper uses the same body layout as the other operations.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string mensagemXml;

        public consultarNFSeRpsRequest()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNFSeRpsResponse", WrapperNamespace = "http://proces.wsnfe2.dsfnet.com.br", IsWrapped = true)]
    public partial class consultarNFSeRpsResponse
    {
        /// <summary>
        /// Filled from consultarNFSeRpsReturn. The field name must match that element exactly.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://proces.wsnfe2.dsfnet.com.br", Order = 0)]
        public string consultarNFSeRpsReturn;

        public consultarNFSeRpsResponse()
        {
        }
    }

}
