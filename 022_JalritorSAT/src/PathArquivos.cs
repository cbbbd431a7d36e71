/*
 * Resolves and creates the folders where CF-e XML files are stored. Each path is a CFe folder
 * under a base path, then a per-kind subfolder, then a yyyyMM month folder. Each property creates
 * its folder on every read if missing and returns the path with a trailing backslash, so callers
 * append a file name directly.
 */
using System;
using System.IO;
using System.Runtime.CompilerServices;

namespace Jalritor.SAT
{
    public class PathArquivos
    {
        private string pathCFe;

        private string anoMes;

        public string cancelamentoEnvio
        {
            get
            {
                return this.CriarPath(string.Concat(this.pathCFe, string.Format("\\Cancelamentos\\{0}\\", this.anoMes)));
            }
        }

        public string cancelamentoRetorno
        {
            get
            {
                return this.CriarPath(string.Concat(this.pathCFe, string.Format("\\Cancelamentos\\Retorno\\{0}\\", this.anoMes)));
            }
        }

        public string vendaEnvio
        {
            get
            {
                return this.CriarPath(string.Concat(this.pathCFe, string.Format("\\VendaEnvio\\{0}\\", this.anoMes)));
            }
        }

        public string vendaRetornoAutorizado
        {
            get
            {
                return this.CriarPath(string.Concat(this.pathCFe, string.Format("\\VendaRetornoAutorizado\\{0}\\", this.anoMes)));
            }
        }

        /// <summary>
        /// A null or empty path falls back to the current directory, and the CFe base folder is
        /// created at once. The month comes from the emission date if given, otherwise from now, so
        /// month 3 gives a string ending in "03".
        /// </summary>
        public PathArquivos(DateTime? dataHoraEmissao = null, string path = "")
        {
            if (string.IsNullOrEmpty(path))
            {
                path = Directory.GetCurrentDirectory();
            }
            this.pathCFe = string.Concat(path, "\\CFe");
            this.CriarPath(this.pathCFe);
            if (!dataHoraEmissao.HasValue)
            {
                this.anoMes = DateTime.Now.ToString("yyyyMM");
            }
            else
            {
                this.anoMes = dataHoraEmissao.Value.ToString("yyyyMM");
            }
        }

        private string CriarPath(string path)
        {
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path);
            }
            return path;
        }
    }
}
