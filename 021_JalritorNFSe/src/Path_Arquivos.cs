/*
 * Builds the folder layout for NFS-e files under an NFSe folder of the web application. The
 * constructor maps the base folder once and fixes a yyyyMM stamp. Each property then combines the
 * two into either a physical path, whose folder is created when read, or an application-relative
 * virtual path. Construction needs a live HTTP request, because it reads HttpContext.Current.
 */
using System;
using System.IO;

namespace Jalritor.NFS_e
{
    public class Path_Arquivos
    {
        #region Campos
        private string path = string.Empty;
        private string pathVirtual = string.Empty;
        private string anoMes = string.Empty;
        #endregion Campos

        #region Construtor
        public Path_Arquivos(DateTime? dataHoraEmissao = null, string path = "")
        {
            if (!string.IsNullOrEmpty(path))
            {
                // With a path such as "~\Dados", the virtual base is "~\Dados\NFSe" and is mapped
                // to disk as given; the separator swap below turns it into "~/Dados/NFSe".
                pathVirtual = path + "\\NFSe";
                this.path = System.Web.HttpContext.Current.Server.MapPath(pathVirtual);
            }
            else
            {
                // The application's folder is mapped and the NFSe folder taken beside it (mapping
                // "~\..\NFSe" itself is refused or leaves the site).
                pathVirtual = "~\\..\\NFSe";
                this.path = System.Web.HttpContext.Current.Server.MapPath("~") + "\\..\\NFSe";
            }

            // Only the virtual path is switched to forward slashes, while the physical paths keep
            // backslashes.
            pathVirtual = pathVirtual.Replace("\\", "/");
            // The stamp is taken once, so a long-lived instance keeps using the month of its
            // emission date or of its creation time.
            if (dataHoraEmissao != null)
                anoMes = dataHoraEmissao.Value.ToString("yyyyMM");
            else
                anoMes = DateTime.Now.ToString("yyyyMM");
        }
        #endregion Construtor

        #region Propriedades
        /// <summary>
        /// Each physical getter creates its folder on every read, while the matching Virtual
        /// getters never touch the disk.
        /// </summary>
        public string NFSe_Lote
        {
            get { return Pasta($"\\Assinadas\\Lotes\\{anoMes}\\"); }
        }
        public string NFSe_Lote_Virtual
        {
            get { return pathVirtual + $"/Assinadas/Lotes/{anoMes}/"; }
        }

        public string NFSe_Consulta
        {
            get { return Pasta($"\\Assinadas\\Consulta\\"); }
        }
        public string NFSe_Consulta_Virtual
        {
            get { return pathVirtual + $"/Assinadas/Consulta/"; }
        }

        public string NFSe_Distribuicao
        {
            get { return Pasta($"\\Distribuicao\\{anoMes}\\"); }
        }
        public string NFSe_Distribuicao_Virtual
        {
            get { return pathVirtual + $"/Distribuicao/{anoMes}/"; }
        }

        public string NFSe_Cancelamento
        {
            get { return Pasta($"\\Distribuicao\\{anoMes}\\Canceladas\\"); }
        }
        public string NFSe_Cancelamento_Virtual
        {
            get { return pathVirtual + $"/Distribuicao/{anoMes}/Canceladas/"; }
        }
        public string NFSe_Danfe
        {
            get { return Pasta($"\\RPS\\{anoMes}\\"); }
        }
        public string NFSE_Danfe_Virtual
        {
            // Strips the leading "~/", so "~/Dados/NFSe" yields "Dados/NFSe/RPS/" plus the stamp,
            // a relative path unlike the other virtual getters. With no path given, "~/../NFSe"
            // becomes "../NFSe/RPS/" plus the stamp.
            get { return pathVirtual.Replace("~/", "") + $"/RPS/{anoMes}/"; }
        }

        public string NFSe_Danfe_Cancelamento
        {
            get { return Pasta($"\\RPS\\{anoMes}\\Canceladas\\"); }
        }

        public string NFSe_RetornoTransmissao
        {
            get { return Pasta($"\\RetornoTransmissao\\{anoMes}\\"); }
        }
        public string NFSe_RetornoTransmissao_Virtual
        {
            get { return pathVirtual + $"/RetornoTransmissao/{anoMes}/"; }
        }

        public string NFSe_RetornoRPS
        {
            get { return Pasta($"\\RetornoRPS\\{anoMes}\\"); }
        }
        public string NFSe_RetornoRPS_Virtual
        {
            get { return pathVirtual + $"/RetornoRPS/{anoMes}/"; }
        }
        #endregion Propriedades

        /// <summary>
        /// The physical folder under the NFS-e folder, created when it is not there yet.
        /// </summary>
        private string Pasta(string subpasta)
        {
            // CreateDirectory also makes any missing parent folders and does nothing when the
            // folder already exists.
            Directory.CreateDirectory(path + subpasta);
            return path + subpasta;
        }
    }
}
