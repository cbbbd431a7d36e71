using System;


#pragma warning disable 1591

namespace Jalritor.Boleto.NossoNumeroDraviren
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="KB_GEO16_Homolog_Full", ConfigurationName="NossoNumeroDraviren.WSNossoNumeroSoapPort")]
    public interface WSNossoNumeroSoapPort
    {
        [System.ServiceModel.OperationContractAttribute(Action="KB_GEO16_Homolog_Fullaction/AWSNOSSONUMERO.Execute", ReplyAction="*")]
        ExecuteResponse Execute(ExecuteRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="KB_GEO16_Homolog_Fullaction/AWSNOSSONUMERO.Execute", ReplyAction="*")]
        System.Threading.Tasks.Task<ExecuteResponse> ExecuteAsync(ExecuteRequest request);
    }
}

#pragma warning restore 1591
