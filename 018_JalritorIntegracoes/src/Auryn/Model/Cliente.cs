/*
 * Customer as read from /usuarios/{id}; RetornaCliente copies every field except idVendedor and
 * telefone2 onto the program's customer entity.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Cliente
    {
        /// <summary>
        /// Starts with an empty Endereco, so a new instance has an address to fill.
        /// </summary>
        public Cliente()
        {
            endereco = new Endereco();
        }

        public int id { get; set; }
        public string nome { get; set; }
        public string email { get; set; }
        public object idVendedor { get; set; }
        public string cpf { get; set; }
        public string cnpj { get; set; }
        public string criacao { get; set; }
        public string telefone1 { get; set; }
        public string telefone2 { get; set; }
        public Endereco endereco { get; set; }
    }
}
