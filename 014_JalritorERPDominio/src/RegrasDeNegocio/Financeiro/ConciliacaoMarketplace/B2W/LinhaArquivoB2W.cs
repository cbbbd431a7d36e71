/*
 * Holds one record as plain string properties, with no parsing or checks of its own.
 */
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoMarketplace.B2W {
    /// <summary>
    /// Without an access modifier the class is internal, visible only inside its assembly.
    /// </summary>
    class LinhaArquivoB2W {
        public  string DataPrevistaPgto { get; set; }
        public string RefPedido { get; set; }
        public string Tipo { get; set; }
        public string Valor { get; set; }
        public string Parcela { get; set; }
    }
}
