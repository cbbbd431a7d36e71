using System;
using System.Web;

namespace Jalritor.CT_e
{
    /// <summary>
    /// Classe para construcao dos patches do CT
    /// </summary>
    public class Patch_Arquivos
    {
        /// <summary>
        /// Inicia um objeto que controla os paths das notas
        /// </summary>
        public Patch_Arquivos(DateTime? dataHoraEmissao = null, string path = "") {
            // A non-empty path is taken as the virtual root, and "\CTe" is appended to it.
            if (!String.IsNullOrEmpty(path)) {
                pathVirtual = path + @"\CTe";
                // MapPath needs HttpContext.Current, so this class can only be built while a web
                // request is being handled.
                this.path = HttpContext.Current.Server.MapPath(pathVirtual);
            } else {
                // With no root given, the folder is resolved one level above the current request's
                // physical directory (mapping a leading ".." that leaves the site root is refused).
                pathVirtual = "..\\CTe";
                this.path = HttpContext.Current.Server.MapPath(".") + "\\" + pathVirtual;
            }
            // This runs after MapPath, so only the virtual URL form uses '/' and the physical path
            // keeps '\'. Every *_Virtual property assumes '/'.
            pathVirtual = pathVirtual.Replace("\\", "/");

            // anoMes names the month subfolder, fixed when the object is built. For example, an
            // emission date in March gives "yyyy03". With no date, the current server month is
            // used, so one instance does not move to the next month on its own.
            if (dataHoraEmissao.HasValue)
                anoMes = dataHoraEmissao.Value.ToString("yyyyMM");
            else
                anoMes = DateTime.Now.ToString("yyyyMM");
        }

        /// <summary>
        /// Root do envio das notas
        /// </summary>
        public string CTe_Envio {
            get {
                // Outgoing signed batches are stored by month under Assinadas\Lotes.
                return path + String.Format("\\\\Assinadas\\\\Lotes\\\\{0}\\\\", anoMes);
            }
        }
        /// <summary>
        /// Path da resposta ao envio e para consultas
        /// </summary>
        public string CTe_Distribuicao {
            get {
                // This is the physical partner of CTe_Distribuicao_Vistual. Both must keep the
                // same folder layout, or saved files will not match the URLs built for them.
                return path + String.Format("\\\\Distribuicao\\\\{0}\\\\", anoMes);
            }
        }
        /// <summary>
        /// Path da resposta ao envio e para consultas
        /// </summary>
        public string CTe_Distribuicao_Vistual {
            get {
                return pathVirtual + String.Format("/Distribuicao/{0}/", anoMes);
            }
        }
        /// <summary>
        /// Path para as cartas de correção de envio
        /// </summary>
        public string CartaCorrecao_Envio {
            get {
                return path + String.Format("\\\\CartaCorrecao\\\\{0}\\\\", anoMes);
            }
        }
        /// <summary>
        /// Path para as cartas de correção de retorno
        /// </summary>
        public string CartaCorreca_Retorno {
            get {
                // Replies are kept inside that month's Distribuicao folder, not beside the request
                // in CartaCorrecao.
                return path + String.Format("\\\\Distribuicao\\\\{0}\\\\CartaCorrecao\\\\", anoMes);
            }
        }
        /// <summary>
        /// Path para as cartas de correção de retorno
        /// </summary>
        public string CartaCorreca_Retorno_Vistual {
            get {
                return pathVirtual + String.Format("/Distribuicao/{0}/CartaCorrecao/", anoMes);
            }
        }
        /// <summary>
        /// Path para as cartas de cancelamento de envio
        /// </summary>
        // Solicitação Cancelamento
        public string Cancelamento_Envio {
            get {
                return path + String.Format("\\\\Cancelamentos\\\\{0}\\\\", anoMes);
            }
        }
        /// <summary>
        /// Path para as cartas de cancelamento de retorno
        /// </summary>
        public string Cancelamento_Retorno {
            get {
                // Unlike the other replies, Retorno comes before the month folder here.
                return path + String.Format("\\\\Cancelamentos\\\\Retorno\\\\{0}\\\\", anoMes);
            }
        }

        public string CTe_Inutilizacao_Numeracao_Envio {
            get {
                return path + String.Format("\\\\Inutilizadas\\\\{0}\\\\", anoMes);
            }
        }

        public string CTe_Inutilizacao_Numeracao_Retorno {
            get {
                // Voided-range replies also sit inside the Distribuicao month folder.
                return path + String.Format("\\\\Distribuicao\\\\{0}\\\\Inutilizadas\\\\", anoMes);
            }
        }
        /// <summary>
        /// Patch para CT-e destinadas API da Sefaz.
        /// </summary>
        public string CTes_Destinados {
            get {
                // This path has no month level, unlike CTeEntrada_Patch, so its contents are not
                // split by month.
                return path + String.Format("\\\\Entrada\\\\");
            }
        }
        /// <summary>
        /// Patch para CT-e destinadas API da Sefaz. Virtual.
        /// </summary>
        public string CTes_Destinados_Virtual {
            get {
                return pathVirtual + String.Format("/Entrada/");
            }
        }
        /// <summary>
        /// Patch para CT-e destinadas API da Sefaz.
        /// </summary>
        public string CTeEntrada_Patch {
            get {
                return path + String.Format("\\\\Entrada\\\\{0}\\\\", anoMes);
            }
        }
        /// <summary>
        /// Patch para CT-e destinadas API da Sefaz. Virtual.
        /// </summary>
        public string CTeEntrada_Virtual {
            get {
                return pathVirtual + String.Format("/Entrada/{0}/", anoMes);
            }
        }
        public string CTeDacte_Patch {
            get {
                return path + String.Format("\\\\Dactes\\\\{0}\\\\", anoMes);
            }
        }
        public string CTeDacte_Virtual {
            get {
                return pathVirtual + String.Format("/Dactes/{0}/", anoMes);
            }
        }

        public string CTe_DistribuicaoCanceladas {
            get {
                // Cancelled documents sit under the month folder, not under Cancelamentos.
                return path + String.Format("\\\\Distribuicao\\\\{0}\\\\Canceladas\\\\", anoMes);
            }
        }

        public string PrestacaoServicoDesacordo_Envio {
            get {
                return path + String.Format("\\\\PrestacaoServicoDesacordo\\\\{0}\\\\", anoMes);
            }
        }
        public string PrestacaoServicoDesacordo_Retorno {
            get {
                // The dispute reply sits under the request's month folder, while the distributed
                // copy goes under Distribuicao.
                return path + String.Format("\\\\PrestacaoServicoDesacordo\\\\{0}\\\\Retorno\\\\", anoMes);
            }
        }
        public string PrestacaoServicoDesacordo_Distribuicao {
            get {
                return path + String.Format("\\\\Distribuicao\\\\{0}\\\\PrestacaoServicoDesacordo\\\\", anoMes);
            }
        }
        public string PrestacaoServicoDesacordo_Retorno_Virtual {
            get {
                return pathVirtual + String.Format("/Distribuicao/{0}/PrestacaoServicoDesacordo/", anoMes);
            }
        }

        private string path = string.Empty;
        private string pathVirtual = string.Empty;
        private string anoMes = string.Empty;
    }
}
