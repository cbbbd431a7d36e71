/*
 * Reply to stock and price posts: a success flag and the server's message.
 */
namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    class Response
    {
        public bool sucesso { get; set; }
        public string mensagem { get; set; }
    }
}
