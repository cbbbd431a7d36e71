/*
 * Lists the channels a return can come through: file, payment intermediary or API.
 */
namespace Jalritor.Boleto.Cobranca.Retorno
{
    public enum TipoRetorno
    {
        Arquivo,

        IntermediadorPagamentos,

        API
    }
}
