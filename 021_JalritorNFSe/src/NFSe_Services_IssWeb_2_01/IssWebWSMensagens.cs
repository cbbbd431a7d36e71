// Message contracts of the provider's service (svcutil style), as its client fills and reads them.
namespace Jalritor.NFS_e.NFSe_Services_IssWeb_2_01
{
    [System.ServiceModel.MessageContract(WrapperName = "consultarNfseServicoTomado", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfseServicoTomado
    {
        /// <summary>
        /// IsWrapped puts every member inside one element that WrapperName names, in the service
        /// namespace. This envelope comes first (Order 0), and both attributes place it in the
        /// schema namespace under the field's name. The body is therefore the wrapper, then
        /// ConsultarNfseServicoTomadoEnvio, then username, then password.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseServicoTomadoEnvio ConsultarNfseServicoTomadoEnvio;

        /// <summary>
        /// Form Unqualified writes username with no namespace, so it appears as a plain child of
        /// the wrapper. If the value is null, the XmlSerializer leaves the element out.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        /// <summary>
        /// Order 2 keeps password after username. The pair travels as ordinary body elements beside
        /// the envelope, not in a SOAP header, so each request class carries its own pair.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        /// <summary>
        /// WCF and the XmlSerializer need this parameterless constructor to create the message. All
        /// fields start null, and the caller sets all three before the call.
        /// </summary>
        public consultarNfseServicoTomado()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfseServicoTomadoResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfseServicoTomadoResponse
    {
        /// <summary>
        /// Each response wrapper holds one member, which the XmlSerializer fills from the matching
        /// element in the schema namespace. If the reply lacks that element, the field stays null,
        /// so check it before use.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseServicoTomadoResposta ConsultarNfseServicoTomadoResposta;

        public consultarNfseServicoTomadoResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfsePorRps", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfsePorRps
    {
        /// <summary>
        /// The field name ConsultarNfseRpsEnvio differs from the operation name
        /// consultarNfsePorRps. The field name, not the operation, sets the name of the element
        /// that is sent.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseRpsEnvio ConsultarNfseRpsEnvio;

        /// <summary>
        /// This is the same credential pair at the same positions, 1 and 2. Changing an Order value
        /// here reorders the elements for this operation only.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        public consultarNfsePorRps()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfsePorRpsResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfsePorRpsResponse
    {
        /// <summary>
        /// The reply is read only if the service's element is named ConsultarNfseRpsResposta, as
        /// the field is. An element with any other name leaves the field null.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseRpsResposta ConsultarNfseRpsResposta;

        public consultarNfsePorRpsResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "recepcionarLoteRps", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class recepcionarLoteRps
    {
        /// <summary>
        /// The wrapper is recepcionarLoteRps, but the inner element is EnviarLoteRpsEnvio, so the
        /// body nests an element whose name does not follow the operation's name.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public EnviarLoteRpsEnvio EnviarLoteRpsEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        /// <summary>
        /// The password goes in the body as plain element text beside the envelope, with nothing
        /// else added to it by this class.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        /// <summary>
        /// This constructor sets no default credentials or envelope.
        /// </summary>
        public recepcionarLoteRps()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "recepcionarLoteRpsResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class recepcionarLoteRpsResponse
    {
        /// <summary>
        /// A batch submission's reply comes back as EnviarLoteRpsResposta. The synchronous variant
        /// further down uses a different element and type, so the two replies are not
        /// interchangeable.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public EnviarLoteRpsResposta EnviarLoteRpsResposta;

        public recepcionarLoteRpsResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfseServicoPrestado", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfseServicoPrestado
    {
        /// <summary>
        /// This class has the same layout as consultarNfseServicoTomado at the top. Only the
        /// wrapper name and the Order 0 element and type differ between the two requests.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseServicoPrestadoEnvio ConsultarNfseServicoPrestadoEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        /// <summary>
        /// As in every request class here, the password comes after the username, and its element
        /// has no namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        public consultarNfseServicoPrestado()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfseServicoPrestadoResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfseServicoPrestadoResponse
    {
        /// <summary>
        /// The element name ConsultarNfseServicoPrestadoResposta must match the reply for the value
        /// to be read. A mismatch gives null rather than an error.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseServicoPrestadoResposta ConsultarNfseServicoPrestadoResposta;

        public consultarNfseServicoPrestadoResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "gerarNfse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class gerarNfse
    {
        /// <summary>
        /// gerarNfse follows the same three-member layout. If the envelope is left null, the
        /// XmlSerializer omits it and the wrapper holds only the credentials.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public GerarNfseEnvio GerarNfseEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        /// <summary>
        /// Each field starts null, so an instance sent without being filled carries an empty
        /// wrapper.
        /// </summary>
        public gerarNfse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "gerarNfseResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class gerarNfseResponse
    {
        /// <summary>
        /// A SOAP fault in place of a normal reply throws from the call before this class is
        /// filled. When an instance exists, GerarNfseResposta holds the reply content.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public GerarNfseResposta GerarNfseResposta;

        public gerarNfseResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "cancelarNfse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class cancelarNfse
    {
        /// <summary>
        /// cancelarNfse puts its envelope first, as every request here does, because Order 0 comes
        /// before the credentials at 1 and 2.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public CancelarNfseEnvio CancelarNfseEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        /// <summary>
        /// The credential elements keep the same names and positions here as in the other nine
        /// request classes.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        public cancelarNfse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "cancelarNfseResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class cancelarNfseResponse
    {
        /// <summary>
        /// Response classes carry no credentials; only the request classes have them.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public CancelarNfseResposta CancelarNfseResposta;

        public cancelarNfseResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "substituirNfse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class substituirNfse
    {
        /// <summary>
        /// substituirNfse has the same wrapper, envelope and credential layout, with
        /// SubstituirNfseEnvio at Order 0 in the schema namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public SubstituirNfseEnvio SubstituirNfseEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        public substituirNfse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "substituirNfseResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class substituirNfseResponse
    {
        /// <summary>
        /// The reply is read from SubstituirNfseResposta under the wrapper substituirNfseResponse
        /// in the service namespace.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public SubstituirNfseResposta SubstituirNfseResposta;

        public substituirNfseResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarLoteRps", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarLoteRps
    {
        /// <summary>
        /// consultarLoteRps sends its ConsultarLoteRpsEnvio envelope first. The credentials follow,
        /// as in every other request.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarLoteRpsEnvio ConsultarLoteRpsEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        public consultarLoteRps()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarLoteRpsResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarLoteRpsResponse
    {
        /// <summary>
        /// The field stays null when the reply carries no ConsultarLoteRpsResposta element.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarLoteRpsResposta ConsultarLoteRpsResposta;

        public consultarLoteRpsResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "recepcionarLoteRpsSincrono", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class recepcionarLoteRpsSincrono
    {
        /// <summary>
        /// The synchronous batch wraps EnviarLoteRpsSincronoEnvio in recepcionarLoteRpsSincrono.
        /// Its envelope type differs from the plain batch's, so the two requests cannot share an
        /// instance.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public EnviarLoteRpsSincronoEnvio EnviarLoteRpsSincronoEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        /// <summary>
        /// Creating the message here does nothing more than the field defaults.
        /// </summary>
        public recepcionarLoteRpsSincrono()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "recepcionarLoteRpsSincronoResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class recepcionarLoteRpsSincronoResponse
    {
        /// <summary>
        /// EnviarLoteRpsSincronoResposta is a type of its own, separate from the plain batch reply,
        /// even though both come from a batch submission.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public EnviarLoteRpsSincronoResposta EnviarLoteRpsSincronoResposta;

        public recepcionarLoteRpsSincronoResponse()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfsePorFaixa", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfsePorFaixa
    {
        /// <summary>
        /// consultarNfsePorFaixa wraps ConsultarNfseFaixaEnvio. The operation and the element again
        /// differ in name, and the element takes the field's name.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseFaixaEnvio ConsultarNfseFaixaEnvio;

        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 1)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string username;

        /// <summary>
        /// This is the last credential pair in the file, with the same Order and unqualified form
        /// as the others.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://ws.issweb.fiorilli.com.br/", Order = 2)]
        [System.Xml.Serialization.XmlElement(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public string password;

        public consultarNfsePorFaixa()
        {
        }
    }

    [System.ServiceModel.MessageContract(WrapperName = "consultarNfsePorFaixaResponse", WrapperNamespace = "http://ws.issweb.fiorilli.com.br/", IsWrapped = true)]
    public partial class consultarNfsePorFaixaResponse
    {
        /// <summary>
        /// The reply element ConsultarNfseFaixaResposta lies in the schema namespace inside the
        /// consultarNfsePorFaixaResponse wrapper.
        /// </summary>
        [System.ServiceModel.MessageBodyMember(Namespace = "http://www.abrasf.org.br/nfse.xsd", Order = 0)]
        [System.Xml.Serialization.XmlElement(Namespace = "http://www.abrasf.org.br/nfse.xsd")]
        public ConsultarNfseFaixaResposta ConsultarNfseFaixaResposta;

        public consultarNfsePorFaixaResponse()
        {
        }
    }

}
