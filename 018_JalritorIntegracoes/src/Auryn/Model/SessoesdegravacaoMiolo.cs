/*
 * One pages engraving session, holding its nome and its texto.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class SessoesdegravacaoMiolo
    {
        public string nome { get; set; }
        public string texto { get; set; }
    }
}
