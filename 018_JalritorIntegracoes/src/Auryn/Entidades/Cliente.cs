/*
 * Carries one Cliente: Auryn code, name, CPF or CNPJ, creation date held as text, two phones,
 * e-mail and an Endereco.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class Cliente
    {
        /// <summary>
        /// Creates the Endereco up front so its fields can be set directly.
        /// </summary>
        public Cliente()
        {
            this.Endereco = new Endereco();
        }

        public int CodClienteAuryn { get; set; }
        public string Descricao { get; set; }
        public string CPF { get; set; }
        public string CNPJ { get; set; }
        public string DataCriacao { get; set; }
        public string Telefone1 { get; set; }
        public string Telefone2 { get; set; }

        public Endereco Endereco { get; set; }

        public string Email { get; set; }
    }
}
