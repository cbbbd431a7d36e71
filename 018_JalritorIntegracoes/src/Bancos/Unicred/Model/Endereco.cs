/*
 * Splits a payer's address into street type, street, number, complement, district, city, state and
 * postal code, all as strings; Pagador nests it.
 */
namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class Endereco
    {
        public string tipoLogradouro { get; set; }
        public string logradouro { get; set; }
        public string numero { get; set; }
        public string complemento { get; set; }
        public string bairro { get; set; }
        public string cidade { get; set; }
        public string uf { get; set; }
        public string cep { get; set; }
    }
}
