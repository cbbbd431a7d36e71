/*
 * Delivery address of an order's customer, held entirely as strings: street, number, complement,
 * district, IdIbge, postal code, reference point, city and state.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoClienteEndereco
    {
        #region Atributos
        public string EnderecoLogradouro { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public string IdIbge { get; set; }
        public string Cep { get; set; }
        public string PontoReferencia { get; set; }
        public string Cidade { get; set; }
        public string Estado { get; set; }
        #endregion
    }
}
