/*
 * Request fields written under each operation element. Only sending fills hash and conteudo, while
 * send, receive and confirm fill filename.
 */
namespace Jalritor.Integracoes.Finnet.Model
{
    public class DadosRequisicao
    {
        public string usuario { get; set; }
        public string senha { get; set; }
        public string caixa_postal { get; set; }
        public string hash { get; set; }
        public string filename { get; set; }
        public string conteudo { get; set; }
        public string encode { get; set; }
    }
}
