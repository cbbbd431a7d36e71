// Service contract and client of the provider's NFS-e web service (svcutil style), as its Transmissao calls it:
// each V3 operation takes the header and the request XML as text and answers with the result XML as text.
namespace Jalritor.NFS_e.NFSe_Services_IssSJP_1_0
{
    /// <summary>
    /// ConfigurationName "nfse" is the contract name a configured endpoint would have to carry. The
    /// client below only takes a binding and an address in code, so it never reads endpoint
    /// configuration.
    /// </summary>
    [System.ServiceModel.ServiceContractAttribute(Namespace = "http://nfe.sjp.pr.gov.br", ConfigurationName = "nfse")]
    public interface nfse
    {
        /// <summary>
        /// RPC style with Encoded use sends the two strings as parts named arg0 and arg1 inside an
        /// element named after the operation, and reads the reply from the part named return.
        /// Passing the arguments in the other order swaps the parts on the wire.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://nfe.sjp.pr.gov.br/RecepcionarLoteRpsV3", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string RecepcionarLoteRpsV3(string arg0, string arg1);

        /// <summary>
        /// The attributes match the batch submission above apart from the Action and the operation
        /// name, so all four V3 calls share one message layout.
        /// </summary>
        [System.ServiceModel.OperationContractAttribute(Action = "http://nfe.sjp.pr.gov.br/ConsultarSituacaoLoteRpsV3", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string ConsultarSituacaoLoteRpsV3(string arg0, string arg1);

        [System.ServiceModel.OperationContractAttribute(Action = "http://nfe.sjp.pr.gov.br/ConsultarNfsePorRpsV3", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string ConsultarNfsePorRpsV3(string arg0, string arg1);

        [System.ServiceModel.OperationContractAttribute(Action = "http://nfe.sjp.pr.gov.br/ConsultarLoteRpsV3", ReplyAction = "*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(Style = System.ServiceModel.OperationFormatStyle.Rpc, Use = System.ServiceModel.OperationFormatUse.Encoded)]
        [return: System.ServiceModel.MessageParameterAttribute(Name = "return")]
        string ConsultarLoteRpsV3(string arg0, string arg1);
    }

    /// <summary>
    /// Joins the contract with IClientChannel, so one object can both make the calls and be opened,
    /// closed or aborted directly.
    /// </summary>
    public interface nfseChannel : nfse, System.ServiceModel.IClientChannel
    {
    }

    public partial class nfseClient : System.ServiceModel.ClientBase<nfse>, nfse
    {
        /// <summary>
        /// This is the only constructor. ClientBase opens the channel on the first call if the
        /// caller has not opened it.
        /// </summary>
        public nfseClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Each method hands its arguments unchanged to the channel proxy. A SOAP fault or a
        /// transport failure surfaces as an exception from this call; otherwise the string is the
        /// content of the return part.
        /// </summary>
        public string RecepcionarLoteRpsV3(string arg0, string arg1)
        {
            return base.Channel.RecepcionarLoteRpsV3(arg0, arg1);
        }

        public string ConsultarSituacaoLoteRpsV3(string arg0, string arg1)
        {
            return base.Channel.ConsultarSituacaoLoteRpsV3(arg0, arg1);
        }

        public string ConsultarNfsePorRpsV3(string arg0, string arg1)
        {
            return base.Channel.ConsultarNfsePorRpsV3(arg0, arg1);
        }

        public string ConsultarLoteRpsV3(string arg0, string arg1)
        {
            return base.Channel.ConsultarLoteRpsV3(arg0, arg1);
        }
    }
}
