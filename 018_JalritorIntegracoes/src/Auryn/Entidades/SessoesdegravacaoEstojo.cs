/*
 * One session entry for an Estojo, pairing a nome with its texto.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class SessoesdegravacaoEstojo
    {
        public string nome { get; set; }
        public string texto { get; set; }
    }
}
