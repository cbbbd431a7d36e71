/*
 * One case engraving session, holding its nome and its texto.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class SessoesdegravacaoEstojo
    {
        public string nome { get; set; }
        public string texto { get; set; }
    }
}
