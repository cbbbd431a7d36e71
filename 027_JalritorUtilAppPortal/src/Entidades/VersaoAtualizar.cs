/*
 * Result of VerificaVersao.VersaoAtualizar: a version, its URL and file name.
 */
namespace Jalritor.Util.AppPortal.Entidades
{
    public class VersaoAtualizar
    {
        public string Versao { get; set; }
        public string Url { get; set; }
        public string NomeArquivo { get; set; }
    }
}
