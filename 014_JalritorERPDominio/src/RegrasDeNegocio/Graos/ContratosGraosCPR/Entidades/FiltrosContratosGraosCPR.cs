/*
 * Search criteria for grain CPR contracts: company and client are required, zero number or harvest
 * means no filter.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.Entidades {

    using System.Web.UI.WebControls;

    public class FiltrosContratosGraosCPR {

        public int Numero { get; set; }

        public int CodEmpresas { get; set; }

        public int CodClientes { get; set; }

        public int Safra { get; set; }

        public string Ordem { get; set; }

        /// <summary>
        /// Null means descending.
        /// </summary>
        public SortDirection? DirecaoOrdem { get; set; }

    }

}
