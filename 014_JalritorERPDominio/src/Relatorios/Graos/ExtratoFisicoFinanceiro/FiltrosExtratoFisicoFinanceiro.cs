using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro
{
    /// <summary>
    /// Filters of the grain sales' physical and financial statement: one company (CodEmpresas
    /// holds its code as text), the product, the period, the customers and harvests (none is
    /// every one), and the captions printed.
    /// </summary>
    [Serializable]
    public class FiltrosExtratoFisicoFinanceiro
    {
        public FiltrosExtratoFisicoFinanceiro()
        {
            CodClientes = new List<int>();
            Safra = new List<string>();
        }

        public string CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public List<int> CodClientes { get; set; }
        public string Inscricao { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public List<string> Safra { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
