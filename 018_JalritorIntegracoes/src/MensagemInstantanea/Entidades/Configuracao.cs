namespace Jalritor.Integracoes.MensagemInstantanea.Entidades
{
    /// <summary>
    /// Account of the SMS provider a message goes through: provider, environment, address of its
    /// API and the credentials it takes (user with password or token).
    /// </summary>
    public class Configuracao
    {
        public Enumerados.TipoDeProvedor Provedor { get; set; }
        public Enumerados.TipoDeAmbiente Ambiente { get; set; }
        public string BaseURL { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }
        public string Token { get; set; }
        public bool EnviarSMSLongo { get; set; }
    }
}
