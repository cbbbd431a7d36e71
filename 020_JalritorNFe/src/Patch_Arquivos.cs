/*
 * Builds the physical and virtual folder paths where NFe, NFCe and CFe files are kept, grouped by
 * operation and by emission month. The constructor resolves the base folders once through the
 * current request's Server.MapPath and fixes the month segment, and each property then appends a
 * fixed subfolder chain to one of those bases. Physical getters use backslash separators and
 * virtual getters use forward slashes. An instance can only be built during a request, since
 * HttpContext.Current is read in the constructor.
 */
using System;
using System.Web;

namespace Jalritor.NF_e
{
	public class Patch_Arquivos {
		private string path = string.Empty;
		private string pathVirtual = string.Empty;
		private string pathNFCe = string.Empty;
		private string pathCFe = string.Empty;
		private string pathNFCeVirtual = string.Empty;
		private string pathCFeVirtual = string.Empty;
		/// <summary>
		/// Six digits (four-digit year, then two-digit month) shared by every dated getter; it is
		/// fixed at construction, so an instance kept past a month boundary still returns the old
		/// month's folders.
		/// </summary>
		private string anoMes = string.Empty;
		/// <summary>
		/// Both arguments are optional: an empty path selects the default folders in the else
		/// branch, and a null date falls back to the server clock.
		/// </summary>
		public Patch_Arquivos(DateTime? dataHoraEmissao = default, string path = "") {
			if (!string.IsNullOrEmpty(path)) {
				// A non-empty base is treated as a virtual path; each document type gets its own
				// subfolder under it, and the same strings are mapped to physical folders below.
				pathVirtual = path + "\\NFe";
				pathNFCeVirtual = path + "\\NFCe";
				pathCFeVirtual = path + "\\CFe";
				this.path = HttpContext.Current.Server.MapPath(pathVirtual);
				pathNFCe = HttpContext.Current.Server.MapPath(path + "\\NFCe");
				pathCFe = HttpContext.Current.Server.MapPath(path + "\\CFe");
			}
			else {
				// With no base, folders sit one level above the application (NFe) or the request's
				// folder, mapped from there (mapping a leading ".." that leaves the site root is
				// refused). Only the NFe virtual path keeps the "~" prefix.
				pathVirtual = "~\\..\\NFe";
				pathNFCeVirtual = "..\\NFCe";
				pathCFeVirtual = "..\\CFe";
				this.path = HttpContext.Current.Server.MapPath("~") + "\\..\\NFe";
				pathNFCe = HttpContext.Current.Server.MapPath(".") + "\\..\\NFCe";
				pathCFe = HttpContext.Current.Server.MapPath(".") + "\\..\\CFe";
			}

			// For example, a base of App\Data becomes the virtual path App/Data/NFe.
			pathVirtual = pathVirtual.Replace("\\", "/");
			pathNFCeVirtual = pathNFCeVirtual.Replace("\\", "/");

			if(dataHoraEmissao != null)
				anoMes = ((DateTime)dataHoraEmissao).ToString("yyyyMM");
			else

				anoMes = DateTime.Now.ToString("yyyyMM");
		}

		public string Inutilizacao_Numeracao_EnvioNFe {
			// Each escaped pair in these format strings is two literal backslash characters, so
			// with base P and month M this returns P\\Inutilizadas\\M\\ with every separator
			// doubled.
			get { return path + string.Format("\\\\Inutilizadas\\\\{0}\\\\", anoMes); }
		}

		public string Inutilizacao_Numeracao_RetornoNFe {
			get { return path + string.Format("\\\\Distribuicao\\\\{0}\\\\Inutilizadas\\\\", anoMes); }
		}

		public string Inutilizacao_Numeracao_EnvioNFCe {
			get { return pathNFCe + string.Format("\\\\Inutilizadas\\\\{0}\\\\", anoMes); }
		}

		public string Inutilizacao_Numeracao_RetornoNFCe {
			get { return pathNFCe + string.Format("\\\\Distribuicao\\\\{0}\\\\Inutilizadas\\\\", anoMes); }
		}
		public string CartaCorrecao_Envio {
			get { return path + string.Format("\\\\CartaCorrecao\\\\{0}\\\\", anoMes); }
		}
		public string CartaCorreca_Retorno {
			get { return path + string.Format("\\\\Distribuicao\\\\{0}\\\\CartaCorrecao\\\\", anoMes); }
		}
		public string CartaCorreca_Retorno_Vistual {
			get { return pathVirtual + string.Format("/Distribuicao/{0}/CartaCorrecao/", anoMes); }
		}
		public string Cancelamento_Envio {
			get { return path + string.Format("\\\\Cancelamentos\\\\{0}\\\\", anoMes); }
		}
		public string Cancelamento_Retorno {
			// Cancellation returns put Retorno before the month, while correction and numbering
			// returns nest under Distribuicao and the month.
			get { return path + string.Format("\\\\Cancelamentos\\\\Retorno\\\\{0}\\\\", anoMes); }
		}

		public string CancelamentoNFCe_Envio {
			get { return pathNFCe + string.Format("\\\\Cancelamentos\\\\{0}\\\\", anoMes); }
		}

		public string CancelamentoNFCe_Retorno {
			get { return pathNFCe + string.Format("\\\\Cancelamentos\\\\Retorno\\\\{0}\\\\", anoMes); }
		}		

		public string NFe_Envio {
			get { return path + string.Format("\\\\Assinadas\\\\Lotes\\\\{0}\\\\", anoMes); }
		}
		public string NFe_Distribuicao {
			get { return path + string.Format("\\\\Distribuicao\\\\{0}\\\\", anoMes); }
		}
		public string NFe_Distribuicao_Vistual {
			get { return pathVirtual + string.Format("/Distribuicao/{0}/", anoMes); }
		}
		public string NFe_Cancelamento_Virtual {
			get { return pathVirtual + string.Format("/Cancelamentos/{0}/", anoMes); }
		}

		public string NFCe_Envio {
			get { return pathNFCe + string.Format("\\\\Assinadas\\\\Lotes\\\\{0}\\\\", anoMes); }
		}
		public string NFCe_Distribuicao {
			get { return pathNFCe + string.Format("\\\\Distribuicao\\\\{0}\\\\", anoMes); }
		}
		public string NFCe_Distribuicao_Vistual {
			get { return pathNFCeVirtual + string.Format("/Distribuicao/{0}/", anoMes); }
		}
		public string NFCe_Cancelamento_Virtual {
			get { return pathNFCeVirtual + string.Format("/Cancelamentos/{0}/", anoMes); }
		}


		/// <summary>
		/// All four consultation getters return the same folder, so request and response files
		/// share one directory per month.
		/// </summary>
		public string NFeConsultaRecebimento_Envio {
			get { return path + string.Format("\\\\Consulta\\\\{0}\\\\", anoMes); }
		}
		public string NFeConsultaRecebimento_Retorno {
			get { return path + string.Format("\\\\Consulta\\\\{0}\\\\", anoMes); }
		}
		public string NFeConsulta_Envio {
			get { return path + string.Format("\\\\Consulta\\\\{0}\\\\", anoMes); }
		}
		public string NFeConsulta_Retorno {
			get { return path + string.Format("\\\\Consulta\\\\{0}\\\\", anoMes); }
		}
		public string NFeDownload_Retorno {
			// Unlike NFeEntrada_Patch, this folder has no month subfolder.
			get { return path + string.Format("\\\\Entrada\\\\"); }
		}
		public string NFeDownload_Retorno_Virtual {
			get { return pathVirtual + string.Format("/Entrada/"); }
		}		
		public string NFeEntrada_Patch {
			get { return path + string.Format("\\\\Entrada\\\\{0}\\\\", anoMes); }
		}
		public string NFeEntrada_Virtual {
			get { return pathVirtual + string.Format("/Entrada/{0}/",(anoMes)); }
		}
		public string NFeDanfe_Patch {
			get { return path + string.Format("\\\\Danfes\\\\{0}\\\\", anoMes); }
		}
		public string NFeDanfe_Virtual {
			// Drops the "~/" prefix, so the default base gives ../NFe/Danfes/M/; a custom base
			// without that prefix is left as is.
			get { return pathVirtual.Replace("~/", "") + string.Format("/Danfes/{0}/", anoMes); }
		}

		public string NFe_DistribuicaoCanceladas {
			get { return path + string.Format("\\\\Distribuicao\\\\{0}\\\\Canceladas\\\\", anoMes); }
		}

		public string NFCe_DistribuicaoCanceladas {
			get { return pathNFCe + string.Format("\\\\Distribuicao\\\\{0}\\\\Canceladas\\\\", anoMes); }
		}

		public string CFe_DistribuicaoCanceladas {
			get { return pathCFe + string.Format("\\\\Distribuicao\\\\{0}\\\\Canceladas\\\\", anoMes); }
		}

		public string CFe_Distribuicao {
			get { return pathCFe + string.Format("\\\\Distribuicao\\\\{0}\\\\", anoMes); }
		}		

	}
}
