namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    /// <summary>
    /// The customer as the customer registration sends it, and one entry of the data the service
    /// answers with (the person and city records it holds for the customer).
    /// </summary>
    internal class Cliente
    {
        public string nome { get; set; }
        public string nome_fantasia { get; set; }
        public string documento { get; set; }
        public string data_nascimento { get; set; }
        public string email { get; set; }
        public string telefone { get; set; }
        public string celular { get; set; }
    }

    internal class Datum
    {
        public int id { get; set; }
        public PessoaId pessoa_id { get; set; }
        public CidadeId cidade_id { get; set; }
    }
}
