/*
 * One session entry for a Capa, pairing a nome with its texto.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class SessoesdegravacaoCapa
    {
        public string nome { get; set; }
        public string texto { get; set; }
    }
}
