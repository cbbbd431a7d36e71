/*
 * One session entry for a Miolo, pairing a nome with its texto.
 */
namespace Jalritor.Integracoes.Auryn.Entidades
{
    public class SessoesdegravacaoMiolo
    {
        public string nome { get; set; }
        public string texto { get; set; }
    }
}
