/*
 * Document kinds used for numbering, with implicit values 0 to 2, each shown through its
 * Portuguese Description label rather than its member name.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos
{
    public enum TipoNumeracaoDocumento
    {
        [Description("Termo de Conformidade")]
        TAB_SementesTermosConformidade_Numero,
        [Description("Laudo de Vistoria")]
        rastreabilidade_TAB_LaudosVistorias_Numero,
        [Description("Termo Aditivo")]
        TAB_SementesTermoAditivo_NumeroTermo
    }
}
