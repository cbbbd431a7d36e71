// WCF client of the NfseServicesPort service contract (svcutil style): each operation is sent through the channel.
namespace Jalritor.NFS_e.NFSe_Services_Isse_2_01
{
    public partial class NfseServicesPortClient : System.ServiceModel.ClientBase<NfseServicesPort>, NfseServicesPort
    {
        /// <summary>
        /// The caller supplies the binding and endpoint address, and ClientBase builds the
        /// NfseServicesPort channel from them when Channel is first used.
        /// </summary>
        public NfseServicesPortClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Each operation passes the XML string unchanged to the matching channel call and returns
        /// the reply string as it came back; this class does no parsing or validation.
        /// </summary>
        public string EnviarLoteRps(string xml)
        {
            return base.Channel.EnviarLoteRps(xml);
        }

        public string EnviarLoteDeducaoSincrono(string xml)
        {
            return base.Channel.EnviarLoteDeducaoSincrono(xml);
        }

        public string EnviarLoteRpsSincrono(string xml)
        {
            return base.Channel.EnviarLoteRpsSincrono(xml);
        }

        public string GerarNfse(string xml)
        {
            return base.Channel.GerarNfse(xml);
        }

        public string CancelarNfse(string xml)
        {
            return base.Channel.CancelarNfse(xml);
        }

        public string SubstituirNfse(string xml)
        {
            return base.Channel.SubstituirNfse(xml);
        }

        public string ConsultarLoteRps(string xml)
        {
            return base.Channel.ConsultarLoteRps(xml);
        }

        public string ConsultarNfseRps(string xml)
        {
            return base.Channel.ConsultarNfseRps(xml);
        }

        public string ConsultarNfseServicoPrestado(string xml)
        {
            return base.Channel.ConsultarNfseServicoPrestado(xml);
        }

        public string ConsultarNfseServicoTomado(string xml)
        {
            return base.Channel.ConsultarNfseServicoTomado(xml);
        }

        /// <summary>
        /// As with every call here, a service fault or transport failure surfaces as an exception
        /// thrown from this method.
        /// </summary>
        public string ConsultarNfseFaixa(string xml)
        {
            return base.Channel.ConsultarNfseFaixa(xml);
        }

        /// <summary>
        /// ValidarXml and Teste return object rather than string, so callers inspect or cast the
        /// result themselves.
        /// </summary>
        public object ValidarXml(string xml)
        {
            return base.Channel.ValidarXml(xml);
        }

        public object Teste(string xml)
        {
            return base.Channel.Teste(xml);
        }

    }
}
