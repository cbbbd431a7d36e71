/*
 * Groups the chosen Conciliadora with its access key, secret key and identifier strings, all
 * freely settable.
 */
namespace Jalritor.Integracoes.ConciliadorasCartoes.Entidades
{
    public sealed class Configuracoes
    {
        public Configuracoes() { }

        public Conciliadora Conciliadora { get; set; }

        public string ChaveAcesso { get; set; }

        public string ChaveSecreta { get; set; }

        public string CodigoIndentificador { get; set; }
    }
}
