/*
 * Mercos error body: a message plus an erros value of any JSON shape.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class Erro
    {
        public string mensagem { get; set; }
        public object erros { get; set; }
    }
}
