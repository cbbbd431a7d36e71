/*
 * Filter settings for the Funrural/Senar report: the selected companies and clients as code and
 * name lists, an optional date range, the Funrural type, entry or exit, one flag per extra levy to
 * analyse, the print mode, a contributor company code, and sorting by a column name with an
 * optional direction.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.RelatorioFunruralSenar
{
    public class FiltrosRelatorioFunruralSenar
    {
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresa { get; set; }
        public List<int> CodClientes { get; set; }
        public List<string> Clientes { get; set; }
        /// <summary>
        /// Both dates are nullable, so a caller can leave either one unset.
        /// </summary>
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }

        public TipoFunrural TipoFunrural { get; set; }

        public TipoEntradaSaida Tipo { get; set; }

        public bool AnalisarFETHAB { get; set; }
        public bool AnalisarIMAFIR { get; set; }
        public bool AnalisarFUNDEMS { get; set; }
        public bool AnalisarFUNDERSUL { get; set; }
        public bool AnalisarIAGRO { get; set; }
        public bool AnalisarFUNDEINFRA { get; set; }
        public bool AnalisarCDO { get; set; }

        public Util.ModoImpressao ModoImpressao { get; set; }

        public int CodEmpresasContribuinte { get; set; }
        public string Ordem { get; set; }
        public System.Web.UI.WebControls.SortDirection? DirecaoOrdem { get; set; }
    }
}
