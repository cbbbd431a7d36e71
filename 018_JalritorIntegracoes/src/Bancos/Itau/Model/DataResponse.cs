/*
 * Response data whose dado_boleto starts as an empty DadosBoleto rather than null.
 */
namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    internal class DataResponse
    {
        public DataResponse()
        {
            dado_boleto = new DadosBoleto();
        }

        public DadosBoleto dado_boleto { get; set; }
    }
}
