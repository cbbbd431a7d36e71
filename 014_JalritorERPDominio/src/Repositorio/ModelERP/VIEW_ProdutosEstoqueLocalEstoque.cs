using Jalritor.ERP.Dominio.Entidades.ControleEstoque;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas.Lanbelor;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.ColetaPolimeros;
using Jalritor.ERP.Dominio.Entidades.ManutencaoIndustrial;
using Jalritor.ERP.Dominio.Entidades.Vendas;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_ProdutosEstoqueLocalEstoque
    {
        public VIEW_ProdutosEstoqueLocalEstoque()
        {

        }

        public int CodProdutos { get; set; }

        public int CodProdutosGrupos { get; set; }

        public int CodEmpresas { get; set; }

        /// <summary>
        /// TipoEstoque is a byte here but an int in the VIEW_TipoEstoque views; the property type
        /// must keep matching the view column or reading fails.
        /// </summary>
        public byte TipoEstoque { get; set; }

        public string LocalEstoque { get; set; }
    }
}
