/*
 * Value display format, Abreviado at 1 or Inteiro at 2, with no member at 0.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum FormatoApresentacaoValor
    {
        [Description("Abreviado")] Abreviado = 1,
        [Description("Inteiro")] Inteiro = 2
    }
}
