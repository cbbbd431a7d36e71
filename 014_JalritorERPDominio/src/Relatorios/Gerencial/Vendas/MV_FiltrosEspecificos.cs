using System.Collections.Generic;
using Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Produtos.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// Filters of the sales query that only some panels pass: the product groups whose rows the
    /// products panel asks for, and whether the sellers panel keeps to the chosen sellers.
    /// </summary>
    public class MV_FiltrosEspecificos
    {
        public bool MontaSQLAgrupamento { get; set; }
        public List<MV_Agrupamentos> Agrupamentos { get; set; }
        public bool FiltrarVendedorFuncionario { get; set; }
    }
}
