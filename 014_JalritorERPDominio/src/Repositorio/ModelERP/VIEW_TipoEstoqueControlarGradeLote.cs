using Jalritor.ERP.Dominio.Entidades.ControleEstoque;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas.Lanbelor;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.ColetaPolimeros;
using Jalritor.ERP.Dominio.Entidades.ManutencaoIndustrial;
using Jalritor.ERP.Dominio.Entidades.Vendas;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_TipoEstoqueControlarGradeLote
    {
        public VIEW_TipoEstoqueControlarGradeLote()
        {

        }

        public int TipoEstoque { get; set; }

        /// <summary>
        /// This flag is an int, so callers compare numbers; a NULL in the view column makes reading
        /// the row fail.
        /// </summary>
        public int ControlarGradeLote { get; set; }
    }
}
