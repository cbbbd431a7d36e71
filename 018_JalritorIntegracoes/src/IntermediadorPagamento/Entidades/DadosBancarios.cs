namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    /// <summary>
    /// The customer's bank account a transfer of another holder is sent to.
    /// </summary>
    public class DadosBancarios
    {
        public string NumeroBanco { get; set; }
        public string Agencia { get; set; }
        public string DigitoVerificadorAgencia { get; set; }
        public string Conta { get; set; }
        public string DigitoVerificadorConta { get; set; }
    }
}
