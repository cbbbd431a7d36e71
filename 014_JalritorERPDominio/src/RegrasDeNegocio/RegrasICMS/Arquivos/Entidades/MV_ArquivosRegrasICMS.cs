/*
 * Describes one file attached to an ICMS rule and derives from it a relative path and an icon URL
 * for display.
 */
using static Jalritor.Util.UI.ArquivosHelper;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Arquivos.Entidades
{
    public class MV_ArquivosRegrasICMS
    {
        public int Cod { get; set; }
        public int CodRegrasICMS { get; set; }
        public string NomeArquivo { get; set; }
        public Arquivo Arquivo { get; set; }

        public string ArquivoDiretorio
        {
            // For CodRegrasICMS 5 and NomeArquivo "a.pdf" this gives "../RegrasICMS/5/a.pdf".
            get { return string.Format("../RegrasICMS/{0}/", CodRegrasICMS) + NomeArquivo; }
        }

        public string ImageUrl
        {
            get
            {
                // Takes the text after the last dot of the whole path; a name without a dot yields
                // "/RegrasICMS/5/a" from the leading "..", which falls to default.
                var extensao = ArquivoDiretorio.Split('.').Last();

                // Matching is case-sensitive, so "PDF" also falls to default.
                switch (extensao)
                {
                    case "pdf":
                        return "IMG/iconPDF.png";
                    case "xls":
                    case "xlsx":
                        return "IMG/iconExcel.png";
                    case "doc":
                    case "docx":
                        return "IMG/iconWord.png";
                    case "png":
                    case "jpeg":
                    case "jpg":
                    case "gif":
                        return "IMG/sem_imagemPequena.gif";
                    default:
                        return "IMG/sem_imagemPequena.gif";
                }
            }
        }
    }
}
