/*
 * Deletes report-generator filter/parameter items, either one at a time by code or entity or all
 * items of one filter/parameter, and removes items from a grid's in-memory list. The code-based
 * overload and ExcluirTodos both funnel into the entity overload. That overload validates the item
 * and marks it for removal, and it saves only when persisteEntidade is true, so callers can batch
 * several deletions into one SaveChanges. The context is supplied by the caller or created here.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Controls;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens
{
    public class ExcluirFiltrosParametrosItens
    {
        private DataBaseEntities _db;

        public ExcluirFiltrosParametrosItens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codFiltrosParametrosItens, bool persisteEntidade = true)
        {
            // Find yields null when no row has this code; the overload below turns that null into
            // a RegraDeNegocioException.
            var tAB_GeradorRelatoriosFiltrosParametrosItens = _db.TAB_GeradorRelatoriosFiltrosParametrosItens.Find(codFiltrosParametrosItens);
            Excluir(tAB_GeradorRelatoriosFiltrosParametrosItens, persisteEntidade);
        }
        /// <summary>
        /// Exclui o item do filtro/parâmetro do gerador de relatórios.
        /// </summary>
        /// <param name="tAB_GeradorRelatoriosFiltrosParametrosItens">Item do filtro/parâmetro a ser excluído.</param>
        /// <param name="persisteEntidade">Indica se as alterações devem ser gravadas.</param>
        public void Excluir(TAB_GeradorRelatoriosFiltrosParametrosItens tAB_GeradorRelatoriosFiltrosParametrosItens, bool persisteEntidade)
        {
            if (tAB_GeradorRelatoriosFiltrosParametrosItens == null)
                throw new RegraDeNegocioException("Item do filtro/parâmetro do gerador de relatórios não encontrado para ser excluído.");

            // Validation runs before Remove, so the entity is only marked for deletion after
            // Validar returns.
            tAB_GeradorRelatoriosFiltrosParametrosItens.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_GeradorRelatoriosFiltrosParametrosItens.Remove(tAB_GeradorRelatoriosFiltrosParametrosItens);
						if (persisteEntidade)
								_db.SaveChanges();
        }

				public void ExcluirTodos(int codFiltrosParametros, bool persisteEntidade)
				{
						// ToList loads every matching item first. Each item is then removed with
						// saving suppressed, and a single SaveChanges follows. With no matching
						// items nothing is removed.
						var item = _db.TAB_GeradorRelatoriosFiltrosParametrosItens.Where(ger => ger.CodGeradorRelatoriosFiltrosParametros == codFiltrosParametros).ToList();
						item.ForEach(x => Excluir(x, false));

						if (persisteEntidade)
								_db.SaveChanges();
				}

				/// <summary>
				/// Works only on the grid's list in memory, not the database: the first item with
				/// codItem is removed, the grid is rebound to the shorter list and the visibility
				/// of column 3 is set again.
				/// </summary>
				public void RemoveItemGrid(GridView gridView, List<MV_FiltrosParametrosItens> itensGrid, int codItem)
        {
            MV_FiltrosParametrosItens item = itensGrid.Where(x => x.Cod == codItem).FirstOrDefault();

            if (item == null)
                throw new RegraDeNegocioException("Item do filtro/parâmetro do gerador de relatórios não encontrado para ser excluído.");

            itensGrid.Remove(item);

            Jalritor.ERP.Dominio.RegrasDeNegocio.Componentes.GridViewHelper.MontaGridView(gridView, itensGrid);
            Jalritor.Util.UI.GridViewHelper.DefineVisibilidadeColuna(ref gridView, 3, VisibilidadeGridView.VisibilidadeGeral);
        }
  }
}
