namespace Jalritor.Integracoes.Bancos.Entidades
{
    /// <summary>
    /// A certificate the bank issued or renewed, as the text it answered, or the bank's message
    /// on a revocation.
    /// </summary>
    public class Certificado
    {
        public string certificado { get; set; }
        public string mensagem { get; set; }
    }
}
