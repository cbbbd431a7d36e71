/*
 * Settings handed to every transfer call: endpoint, credentials, mailbox, file name and bytes,
 * with Encode fixed at "UTF-8".
 */
namespace Jalritor.Integracoes.Finnet.Entidades
{
    public class Configuracao
    {
        public string UrlComunicacao { get; set; }
        public string Usuario { get; set; }
        public string Senha { get; set; }
        public string CaixaPostal { get; set; }
        public string NomeArquivo { get; set; }
        public byte[] Conteudo { get; set; }
        public string Encode { get; private set; } = "UTF-8";
    }
}
