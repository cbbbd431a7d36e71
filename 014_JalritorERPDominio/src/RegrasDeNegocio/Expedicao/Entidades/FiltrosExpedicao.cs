/*
 * Carries shipment search filters as plain properties with no logic. Several filters come as a
 * code paired with a display text, such as CodTransportador with Transportador. Nothing here keeps
 * each pair in step.
 */
using System;
using System.Collections.Generic;
using System.Web.UI.WebControls;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Expedicao.Entidades
{
    public class FiltrosExpedicao
    {
        public List<int> CodEmpresas { get; set; }
        public List<string> Empresas { get; set; }

        public List<int> CodFuncionarios { get; set; }

        public List<string> Funcionarios { get; set; }
        public DateTime DataInicial { get; set; }
        public DateTime DataFinal { get; set; }
        public int TipoPeriodo { get; set; }
        public int CodExpedicaoStatus { get; set; }
        public string ExpedicaoStatus { get; set; }
        public List<int> CodPedidosStatus { get; set; }
        /// <summary>
        /// This is nullable, so "not set" can be told apart from code 0. The other single codes are
        /// plain ints, which default to 0.
        /// </summary>
        public int? CodStatusLogistica { get; set; }
        public string StatusLogistica { get; set; }
        public int CodTransportador { get; set; }
        public string Transportador { get; set; }
        public int CodExpedicao { get; set; }
        public int NumeroDocumento { get; set; }
        public ModoImpressao ModoImpressao { get; set; }

        public string Ordem { get; set; }

        /// <summary>
        /// Null when no sort direction was chosen. SortDirection comes from
        /// System.Web.UI.WebControls.
        /// </summary>
        public SortDirection? DirecaoOrdem { get; set; }
        public int CodProduto { get; set; }
        public int CodPavimento { get; set; }
        public int CodFase { get; set; }
        public int CodSubFase { get; set; }
        public string Identificacao { get; set; }
    }
}
