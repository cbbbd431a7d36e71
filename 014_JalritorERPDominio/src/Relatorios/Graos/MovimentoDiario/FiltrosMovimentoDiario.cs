/*
 * Holds the filter choices for a daily grain movement report: company, nature and product group
 * codes in lists, each with a list of matching names, plus a single product and grain type code
 * with their names, an optional date range, a print mode and a report type.
 */
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.MovimentoDiario
{
    public class FiltrosMovimentoDiario
    {
        public FiltrosMovimentoDiario()
        {
            // Only CodEmpresas starts as an empty list; the other lists stay null until assigned,
            // so code reading them must check for null.
            CodEmpresas = new List<int>();
        }

        public List<int> CodEmpresas { get; set; }
        public List<string> Empresa { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodCulturasTiposGrao { get; set; }
        public string CulturasTiposGrao { get; set; }
        /// <summary>
        /// Both dates are nullable, so either end of the range can be left unset.
        /// </summary>
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public List<int> CodNaturezas { get; set; }
        public List<string> Natureza { get; set; }
        public List<int> CodProdutosGrupos { get; set; }
        public List<string> ProdutosGrupos { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
        public TipoRelatorio TipoRelatorio { get; set; }

        public int TipoMovimento { get; set; }


    }
}
