using Jalritor.ERP.Dominio.Entidades.Vendas;
using Jalritor.ERP.Dominio.Entidades.ManutencaoIndustrial;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas.Lanbelor;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.ColetaPolimeros;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_TipoEstoqueNaturezaOperacao
    {
        public VIEW_TipoEstoqueNaturezaOperacao()
        {

        }

        public int CodNaturezaOperacao { get; set; }

        public int TipoEstoque { get; set; }

        /// <summary>
        /// ControlarEstoque is text and may be null, so callers must handle null as well as each
        /// stored value.
        /// </summary>
        public string ControlarEstoque { get; set; }
    }
}
