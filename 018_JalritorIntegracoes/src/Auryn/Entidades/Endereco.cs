/*
 * Plain address record whose fields, Numero and CEP included, are all strings, so leading zeros
 * and letters are kept as given.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Endereco
    {
        public string CEP { get; set; }
        public string Rua { get; set; }
        public string Numero { get; set; }
        public string Bairro { get; set; }
        public string Complemento { get; set; }
        public string Cidade { get; set; }
        public string Estado { get; set; }
    }
}
