using Jalritor.ERP.Dominio.Entidades.Vendas;
using Jalritor.ERP.Dominio.Entidades.ManutencaoIndustrial;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas.Lanbelor;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.AcompanhamentoEntregaMateriasPrimas;
using Jalritor.ERP.Dominio.Entidades.ControleEstoque.ColetaPolimeros;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_TipoEstoqueControlarCliente
    {
        public VIEW_TipoEstoqueControlarCliente()
        {

        }

        public int TipoEstoque { get; set; }

        /// <summary>
        /// This flag is a string, not an int as in VIEW_TipoEstoqueControlarGradeLote; compare it
        /// as text and expect null.
        /// </summary>
        public string ControlaCliente { get; set; }
    }
}
