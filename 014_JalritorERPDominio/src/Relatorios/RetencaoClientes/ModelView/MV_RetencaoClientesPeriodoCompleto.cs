/*
 * A flat record holding client and economic-group identifiers, one sale's optional value and
 * emission date, and integer filter codes, all as settable properties without behavior.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.RetencaoClientes.ModelView
{
    public class MV_RetencaoClientesPeriodoCompleto
    {
        #region Cliente

        public int CodClientes { get; set; }
        public string DescricaoCliente { get; set; }
        public int CodClientesGrupoEconomico { get; set; }
        public string DescricaoClienteGrupoEconomico { get; set; }

        #endregion

        #region Venda

        /// <summary>
        /// Both sale fields are nullable, so readers must handle a row with no value or date.
        /// </summary>
        public decimal? Valor { get; set; }
        public DateTime? DataEmissao { get; set; }

        #endregion
        
        #region Filtros

        public int CodEmpresas { get; set; }
        public int CodProdutosGrupos { get; set; }
        public int CodFuncionarios { get; set; }
        public int CodFornecedor { get; set; }
        public int CodClientesTipologias { get; set; }
        public int CodCidadesTipologias { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        /// <summary>
        /// The only nullable filter; the other int filters read 0 when unset.
        /// </summary>
        public int? CodClientesCategoria { get; set; }
        public int Status { get; set; }

        #endregion
    }
}
