/*
 * Carries the criteria for listing ICMS guides and the documents linked to one guide: company,
 * optional date range, assessment type, state, note codes to exclude, sort field and optional sort
 * direction. Leaving DirecaoOrdem null lets the consumer apply its own default order.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.Entidades
{
    public class FiltrosGuiaICMS
    {
        public FiltrosGuiaICMS()
        {
            // The list is created here so callers can add codes straight away without checking for
            // null.
            NotasEstadoOrigemExcluirDestino = new List<int>();
        }

        public int CodEmpresas { get; set; }

        public DateTime? DataInicial { get; set; }

        public DateTime? DataFinal { get; set; }

        public Jalritor.Integracoes.GuiaRecolhimento.Enumerados.TipoICMS TipoApuracao { get; set; }

        public string Estado { get; set; }

        public List<int> NotasEstadoOrigemExcluirDestino { get; set; }

        public string Ordem { get; set; }

        public System.Web.UI.WebControls.SortDirection? DirecaoOrdem { get; set; }
    }

    public class FiltrosGuiaICMSDocumentos
    {
        public int CodICMGuias { get; set; }

        public int CodUsuarios { get; set; }

        public string Ordem { get; set; }

        public System.Web.UI.WebControls.SortDirection? DirecaoOrdem { get; set; }
    }
}
