using Jalritor.Boleto.Cobranca;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    /// <summary>
    /// Selects the issuer codes written in the detail records.
    /// </summary>
    public enum Emitente
    {
        /// <summary>
        /// Convênio emitido pela cedente, banco opera na forma de DÉBITO AUTOMÁTICO
        /// </summary>
        Cedente,
        /// <summary>
        /// Convênio emitido pelo banco, banco opera na emissão total (cedente NÃO recebe o bolato)
        /// </summary>
        Banco
    }
}
