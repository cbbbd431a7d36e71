using Jalritor.Boleto.Cobranca;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    /// <summary>
    /// Two layouts, each named by its system in the comments below.
    /// </summary>
    public enum CaixaLayout
    {
        /// <summary>
        /// Sistema de Informações de Cobrança
        /// </summary>
        SICOB, 
        
        /// <summary>
        /// Sistema de Gerenciamento de Cobrança
        /// </summary>
        SIGCB, 
    }
}
