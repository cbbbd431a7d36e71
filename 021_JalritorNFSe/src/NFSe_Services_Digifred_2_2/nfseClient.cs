// Service contract and client of the provider's ABRASF service (svcutil style): each operation sends
// the header and the layout XML as text and answers with outputXML.
namespace Jalritor.NFS_e.NFSe_Services_Digifred_2_2
{
    /// <summary>
    /// Unlike the string-only proxies, each operation here takes a request message object and
    /// answers a response message object. The public two-string overloads on the client build and
    /// unwrap those objects.
    /// </summary>
    [System.ServiceModel.ServiceContract(Namespace = "http://nfse.abrasf.org.br", ConfigurationName = "nfse")]
    public interface nfse
    {
        /// <summary>
        /// Every operation sets Action to the ABRASF namespace plus its name and ReplyAction to
        /// "*", so replies are accepted whatever action they carry. SupportFaults makes the
        /// XmlSerializer read fault details as well.
        /// </summary>
        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/CancelarNfse", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        CancelarNfseResponse CancelarNfse(CancelarNfseRequest request);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarLoteRpsResponse ConsultarLoteRps(ConsultarLoteRpsRequest request);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfseServicoPrestado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseServicoPrestadoResponse ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfseServicoTomado", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfseServicoTomadoResponse ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorFaixa", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfsePorFaixaResponse ConsultarNfsePorFaixa(ConsultarNfsePorFaixaRequest request);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/ConsultarNfsePorRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        ConsultarNfsePorRpsResponse ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request);

        [System.ServiceModel.OperationContract(Action = "http://nfse.abrasf.org.br/RecepcionarLoteRps", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormat(SupportFaults = true)]
        RecepcionarLoteRpsResponse RecepcionarLoteRps(RecepcionarLoteRpsRequest request);

    }

    public partial class nfseClient : System.ServiceModel.ClientBase<nfse>, nfse
    {
        /// <summary>
        /// The caller supplies the binding and the endpoint; nothing is read from configuration.
        /// </summary>
        public nfseClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// This is an explicit interface implementation, which keeps it off the class's public
        /// surface so the two-string overload below can share the name. It passes the message
        /// object straight to the channel.
        /// </summary>
        CancelarNfseResponse nfse.CancelarNfse(CancelarNfseRequest request)
        {
            return base.Channel.CancelarNfse(request);
        }

        /// <summary>
        /// Wraps the header and the layout XML into the request message, sends it through the
        /// explicit member above, and returns only outputXML. The cast to nfse is needed because
        /// the explicit member is not visible through the class itself.
        /// </summary>
        public string CancelarNfse(string nfseCabecMsg, string nfseDadosMsg)
        {
            // Example: CancelarNfse(cabec, dados) sends a CancelarNfseRequest with nfseCabecMsg =
            // cabec and nfseDadosMsg = dados. If the answer's outputXML is empty or absent, that
            // empty or null string is returned as is.
            return ((nfse)this).CancelarNfse(new CancelarNfseRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

        ConsultarLoteRpsResponse nfse.ConsultarLoteRps(ConsultarLoteRpsRequest request)
        {
            return base.Channel.ConsultarLoteRps(request);
        }

        /// <summary>
        /// Same wrap, send and unwrap steps as CancelarNfse, for the lot query. The pairs for the
        /// remaining operations below repeat this, differing only in their request and response
        /// types.
        /// </summary>
        public string ConsultarLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            return ((nfse)this).ConsultarLoteRps(new ConsultarLoteRpsRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

        ConsultarNfseServicoPrestadoResponse nfse.ConsultarNfseServicoPrestado(ConsultarNfseServicoPrestadoRequest request)
        {
            return base.Channel.ConsultarNfseServicoPrestado(request);
        }

        public string ConsultarNfseServicoPrestado(string nfseCabecMsg, string nfseDadosMsg)
        {
            return ((nfse)this).ConsultarNfseServicoPrestado(new ConsultarNfseServicoPrestadoRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

        ConsultarNfseServicoTomadoResponse nfse.ConsultarNfseServicoTomado(ConsultarNfseServicoTomadoRequest request)
        {
            return base.Channel.ConsultarNfseServicoTomado(request);
        }

        public string ConsultarNfseServicoTomado(string nfseCabecMsg, string nfseDadosMsg)
        {
            return ((nfse)this).ConsultarNfseServicoTomado(new ConsultarNfseServicoTomadoRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

        ConsultarNfsePorFaixaResponse nfse.ConsultarNfsePorFaixa(ConsultarNfsePorFaixaRequest request)
        {
            return base.Channel.ConsultarNfsePorFaixa(request);
        }

        public string ConsultarNfsePorFaixa(string nfseCabecMsg, string nfseDadosMsg)
        {
            return ((nfse)this).ConsultarNfsePorFaixa(new ConsultarNfsePorFaixaRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

        ConsultarNfsePorRpsResponse nfse.ConsultarNfsePorRps(ConsultarNfsePorRpsRequest request)
        {
            // Each explicit member is a pure pass-through, so a fault thrown by the channel
            // propagates through the public overload to the caller.
            return base.Channel.ConsultarNfsePorRps(request);
        }

        public string ConsultarNfsePorRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            return ((nfse)this).ConsultarNfsePorRps(new ConsultarNfsePorRpsRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

        RecepcionarLoteRpsResponse nfse.RecepcionarLoteRps(RecepcionarLoteRpsRequest request)
        {
            return base.Channel.RecepcionarLoteRps(request);
        }

        /// <summary>
        /// Batch sending uses the same wrapping. Neither string is checked before it goes out, so
        /// any validation of the layout XML must be done by the caller beforehand.
        /// </summary>
        public string RecepcionarLoteRps(string nfseCabecMsg, string nfseDadosMsg)
        {
            return ((nfse)this).RecepcionarLoteRps(new RecepcionarLoteRpsRequest { nfseCabecMsg = nfseCabecMsg, nfseDadosMsg = nfseDadosMsg }).outputXML;
        }

    }
}
