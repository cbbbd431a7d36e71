/*
 * Print layout for slips: Normal, the zero default, or Carne.
 */
using Jalritor.Boleto.Cobranca;

namespace Jalritor.Boleto.Cobranca.UtilBoleto
{
    public enum LayoutImpressaoBoleto
    {
        Normal,
        Carne
    }
}
