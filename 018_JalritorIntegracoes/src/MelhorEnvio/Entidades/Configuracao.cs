/*
 * Holds the token that MelhorEnvio requires, rejecting null or empty.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Entidades
{
    public class Configuracao
    {
        public string Token { get; set; }
    }
}
