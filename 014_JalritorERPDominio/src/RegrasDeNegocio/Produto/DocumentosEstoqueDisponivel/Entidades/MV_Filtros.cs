/*
 * Filters read by ConsultarDocumentosEstoqueDisponivel: product code, company codes (empty means
 * every company), stock formula identifier, and whether the insumos module adds culture data.
 */
using Jalritor.Util;
using Jalritor.Util.UI.Controls;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.DocumentosEstoqueDisponivel.Entidades
{
    public class MV_Filtros
    {
        public MV_Filtros()
        {
            this.CodEmpresas = new List<int>();
        }

        public int CodProdutos { get; set; }
        public List<int> CodEmpresas { get; set; }
        public string FormulaEstoqueDisponivel { get; set; }
        public bool UtilizaModuloInsumos { get; set; }
    }
}
