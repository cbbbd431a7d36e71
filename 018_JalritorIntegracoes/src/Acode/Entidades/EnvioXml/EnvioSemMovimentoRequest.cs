/*
 * Body that EnviarArquivoSemMovimento serializes to JSON: a data string and the cnpjRedes array.
 */
namespace Jalritor.Integracoes.Acode.Entidades.EnvioXml
{
    public class EnvioSemMovimentoRequest
    {
        public string data { get; set; }
        public string[] cnpjRedes { get; set; }
    }
}
