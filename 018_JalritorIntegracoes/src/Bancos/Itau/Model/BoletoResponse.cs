namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    /// <summary>
    /// The bank's answer to a boleto registered: the same "data" with the slips' digitable line,
    /// bar code and our number filled in.
    /// </summary>
    internal class BoletoResponse
    {
        public DataResponse data { get; set; } = new DataResponse();
    }

    /// <summary>
    /// The bank's answer to a certificate revoked.
    /// </summary>
    internal class CertificadoResponse
    {
        public string mensagem { get; set; }
    }
}
