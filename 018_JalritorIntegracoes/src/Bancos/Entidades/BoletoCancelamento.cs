namespace Jalritor.Integracoes.Bancos.Entidades
{
    /// <summary>
    /// The boleto to write off at the bank: its number there (NossoNumero or the API's id) and the
    /// account data some banks ask with it.
    /// </summary>
    public class BoletoCancelamento
    {
        public string NossoNumero { get; set; }
        public string IDBoletoAPI { get; set; }
        public string CNPJBeneficiario { get; set; }
        public int NumeroConvenio { get; set; }
        public string NumeroContaCorrente { get; set; }
        public int? Carteira { get; set; }
    }
}
