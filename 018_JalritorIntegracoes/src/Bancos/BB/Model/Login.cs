/*
 * Holds only a scope string for a BB login request.
 */
namespace Jalritor.Integracoes.Bancos.BB.Model
{
    public class Login
    {
        public string scope { get; set; }
    }
}
