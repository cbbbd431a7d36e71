using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete
{
    /// <summary>
    /// Classe responsável por retornar lista de Configuração Intervalo Valor Frete.
    /// </summary>
    public class ConsultarPedidosConfiguradorFrete
    {
        private DataBaseEntities db;

        /// <summary>
        /// Construtor inicializando a base de dados.
        /// </summary>
        /// <param name="db"></param>
        public ConsultarPedidosConfiguradorFrete(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Método responsável por retornar as configurações de intervalo do frete, ordenadas pelo identificador.
        /// </summary>
        /// <param name="ordem">Ordem que será realizada a pesquisa.</param>
        /// <param name="direcaoOrdem">Tipo de direção a ser feita ordenação.</param>
        /// <returns></returns>
        public IQueryable<MV_PedidosConfiguradorFrete> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Every row is marked Edit so that a save from the list updates the row rather than
            // inserting a new one.
            var dados = db.TAB_PedidosConfiguradorFrete.Select(conf => new MV_PedidosConfiguradorFrete
            {
                Edit = true,
                Cod = conf.Cod,
                IntervaloInicialValorPedido = conf.IntervaloInicialValorPedido,
                IntervaloFinalValorPedido = conf.IntervaloFinalValorPedido,
                ValorFrete = conf.ValorFrete
            });

            // Only "Cod" is a known sort column; any other value, including empty, sorts by Cod
            // descending whatever the direction.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        dados = dados.OrderBy(x => x.Cod);
                    else
                        dados = dados.OrderByDescending(x => x.Cod);
                    break;
                default:
                    dados = dados.OrderByDescending(x => x.Cod);
                    break;
            }

            // The query is returned unexecuted, so callers can page or filter it before it reaches
            // the database.
            return dados;
        }
    }
}
