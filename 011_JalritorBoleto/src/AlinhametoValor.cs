/*
 * Alignment choice passed to FormataCampo: Direita, the zero default, or Esquerda.
 */
namespace Jalritor.Boleto
{
    public enum AlinhametoValor
    {
        Direita,
        Esquerda
    }
}
