using Evvavex.Util;
using System;
using System.Web;

namespace Jalritor.EFDReinf
{
    /// <summary>
    /// Classe que gerencia os paths
    /// </summary>
    public class Patch_Arquivos
    {
        private string path = string.Empty;
        private string pathVirtual = string.Empty;
        private string anoMes = string.Empty;

        /// <summary>
        /// Inicializa uma nova instância da classe <see cref="Patch_Arquivos" />.
        /// </summary>
        /// <param name="dataInicial">Data cujo ano e mês definem a pasta do protocolo</param>
        /// <param name="path">Caminho virtual base</param>
        public Patch_Arquivos(DateTime? dataInicial = null, string path = "") :
            base()
        {
            if (!string.IsNullOrEmpty(path))
            {
                this.pathVirtual = path + @"\EFDReinf";
                // Needs a live HTTP request, because HttpContext.Current is null outside one and
                // MapPath would throw.
                this.path = HttpContext.Current.Server.MapPath(pathVirtual);
            }
            else
            {
                // With no base path given, the folder sits one level above the current request's
                // physical folder (mapping a leading ".." that leaves the site root is refused).
                this.pathVirtual = @"..\EFDReinf";
                this.path = HttpContext.Current.Server.MapPath(".") + @"\" + pathVirtual;
            }
            // Only the web path gets forward slashes; the disk path was mapped before this line
            // and keeps backslashes.
            pathVirtual = pathVirtual.Replace("\\", "/");
            // The year and month fix the folder once per instance, e.g. 15 March 2024 gives
            // "202403"; without a date, the server's local clock is used.
            if (dataInicial.HasValue)
                this.anoMes = dataInicial.Value.ToString("yyyyMM");
            else
                this.anoMes = DateTime.Now.ToString("yyyyMM");
        }

        public string Reinf_Envio
        {
            get
            {
                // The verbatim string keeps doubled backslashes, so a March 2024 date yields path
                // + "\\Assinadas\\Lotes\\202403\\".
                return path + string.Format(@"\\Assinadas\\Lotes\\{0}\\", anoMes);
            }
        }

        public string Reinf_Envio_Virtual
        {
            get
            {
                return pathVirtual + string.Format(@"/Assinadas/Lotes/{0}/", anoMes);
            }
        }

        /// <summary>
        /// Returns the same folder as Reinf_Envio.
        /// </summary>
        public string Reinf_EnvioRetorno
        {
            get
            {
                return path + string.Format(@"\\Assinadas\\Lotes\\{0}\\", anoMes);
            }
        }

        public string Reinf_EnvioRetornoErros
        {
            get
            {
                return path + string.Format(@"\\Assinadas\\Lotes\\{0}\\Erros\\", anoMes);
            }
        }

        public string Reinf_EnvioIndividual
        {
            get
            {
                return path + string.Format(@"\\Assinadas\\Lotes\\{0}\\Individual\\", anoMes);
            }
        }

        public string Reinf_Envio_VirtualIndividual
        {
            get
            {
                return pathVirtual + string.Format(@"/Assinadas/Lotes/{0}/Individual/", anoMes);
            }
        }

        public string Reinf_RetornoSefaz
        {
            get
            {
                return path + string.Format(@"\\Assinadas\\Lotes\\{0}\\Retorno\\", anoMes);
            }
        }

        public string Reinf_Retorno_VirtualRetornoSefaz
        {
            get
            {
                return pathVirtual + string.Format(@"/Assinadas/Lotes/{0}/Retorno/", anoMes);
            }
        }
    }
}
