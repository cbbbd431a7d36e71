/*
 * Camera settings: Endereco is the base address, and Usuario and Senha are the credentials for the
 * Intelbras snapshot request.
 */
namespace Jalritor.Integracoes.Cameras.Entidades
{
    public sealed class Configuracao
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Endereco { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }
        public TipoIntegracaoCamera TipoIntegracaoCamera { get; set; }

    }
}
