namespace Jalritor.NFS_e.NFSe_Services_Pronim_1_0 {
    using System;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="NFSe_Services_Pronim_1_0.INFSeIntegracaoDEISS")]
    public interface INFSeIntegracaoDEISS {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISS", ReplyAction="http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNFSeDEISSResponse")]
        string ConsultarNFSeDEISS(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISS", ReplyAction="http://tempuri.org/INFSeIntegracaoDEISS/ObterNotasDEISSResponse")]
        string ObterNotasDEISS(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISS", ReplyAction="http://tempuri.org/INFSeIntegracaoDEISS/ConsultarNotasFaltantesNFSeDEISSResponse")]
        string ConsultarNotasFaltantesNFSeDEISS(string xml);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodo", ReplyAction="http://tempuri.org/INFSeIntegracaoDEISS/ConsultarTodasNotasPorPeriodoResponse")]
        string ConsultarTodasNotasPorPeriodo(string xml);
    }
}
