namespace Jalritor.Integracoes.Bancos.Entidades
{
    /// <summary>
    /// A certificate the bank issued, renewed or revoked, as the text it answered.
    /// </summary>
    public class Certificado
    {
        public string certificado { get; set; }
    }
}
