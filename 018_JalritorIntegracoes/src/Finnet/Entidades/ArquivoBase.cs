/*
 * Flat set of strings used as the request payload by both Finnet SOAP envelopes, pairing
 * credentials with the file name, content and encoding.
 */
namespace Jalritor.Integracoes.Finnet.Entidades
{ 
    public class ArquivoBase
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
