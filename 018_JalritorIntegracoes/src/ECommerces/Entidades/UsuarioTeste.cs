/*
 * A user name and password pair held as strings.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class UsuarioTeste
    {
        public string Usuario { get; set; }
        public string Senha { get; set; }

    }
}
