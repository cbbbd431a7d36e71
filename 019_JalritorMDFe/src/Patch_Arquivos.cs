using System;
using System.Web;

namespace Jalritor.MDF_e
{
    /// <summary>
    /// Builds the monthly folders under MDFe where stored documents go. The relative paths with
    /// forward slashes serve as web links. The MapPath paths are physical disk paths.
    /// </summary>
    public class Patch_Arquivos
    {
        /// <summary>
        /// Pasta caminho MDF-e
        /// </summary>
        private string pasta = string.Empty;

        /// <summary>
        /// path caminho MDF-e
        /// </summary>
        private string path = string.Empty;

        private string anoMes = string.Empty;

        public Patch_Arquivos(DateTime? dataHoraEmissao = null)
        {
            pasta = "../MDFe";
            // Needs a live HTTP request. Outside one, HttpContext.Current is null and construction
            // throws. The folder sits one level above the request's physical folder (mapping a
            // leading ".." that leaves the site root is refused).
            path = HttpContext.Current.Server.MapPath(".") + @"\..\MDFe";

            // Files go under the month of issue when one is given, so a document issued in month 3
            // lands in a folder ending "03" whatever the current date.
            if (dataHoraEmissao != null)
                anoMes = dataHoraEmissao.Value.ToString("yyyyMM");
            else
                anoMes = DateTime.Now.ToString("yyyyMM");
        }

        public string MDFe_PDF_Pasta
        {
            get { return pasta + string.Format(@"/Damdfes/{0}/", anoMes); }
        }

        public string MDFe_PDF
        {
            get { return path + string.Format(@"\\Damdfes\\{0}\\", anoMes); }
        }

        public string MDFe_Envio
        {
            get { return path + string.Format(@"\\Assinadas\\{0}\\", anoMes); }
        }

        public string MDFe_Distribuicao
        {
            get { return path + string.Format(@"\\Distribuicao\\{0}\\", anoMes); }
        }

        public string Cancelamento_Envio
        {
            get { return path + string.Format(@"\\Cancelamentos\\{0}\\", anoMes); }
        }

        public string Cancelamento_Retorno
        {
            get { return path + string.Format(@"\\Cancelamentos\\Retorno\\{0}\\", anoMes); }
        }

        public string Encerramento_Envio
        {
            get { return path + string.Format(@"\\Encerramento\\{0}\\", anoMes); }
        }

        public string Encerramento_Retorno
        {
            get { return path + string.Format(@"\\Encerramento\\Retorno\\{0}\\", anoMes); }
        }

        public string MDFe_DistribuicaoCencaladas
        {
            // Cancelled copies sit inside the month folder, not beside it.
            get { return path + string.Format(@"\\Distribuicao\\{0}\\Canceladas\\", anoMes); }
        }


    }
}
