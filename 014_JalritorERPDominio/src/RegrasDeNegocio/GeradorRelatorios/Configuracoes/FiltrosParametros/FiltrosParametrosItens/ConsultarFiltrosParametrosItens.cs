/*
 * Builds a deferred query of report-generator filter/parameter items, projected into
 * MV_FiltrosParametrosItens, ordered by item code and narrowed to the parent codes the caller asks
 * for. The query runs only when enumerated, against the context passed in or created by the
 * constructor.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using LinqKit;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.FiltrosParametros.FiltrosParametrosItens
{
    public class ConsultarFiltrosParametrosItens
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Passing an existing context lets this query share it with other operations; without one,
        /// a private context is created.
        /// </summary>
        public ConsultarFiltrosParametrosItens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        public IQueryable<MV_FiltrosParametrosItens> CarregarDados(List<Int32> codFiltrosParametros)
        {
            var gruposGeradorRelatorios = from grfi in _db.TAB_GeradorRelatoriosFiltrosParametrosItens
                                          from grf in _db.TAB_GeradorRelatoriosFiltrosParametros.Where(x => x.Cod == grfi.CodGeradorRelatoriosFiltrosParametros).DefaultIfEmpty()
                                          orderby grfi.Cod
                                          select new MV_FiltrosParametrosItens
                                          {
                                              Cod = grfi.Cod,
                                              CodGeradorRelatoriosFiltrosParametros = grfi.CodGeradorRelatoriosFiltrosParametros,
																							Valor = grfi.Valor,
																							Descricao = grfi.Descricao,
                                          };

						// An empty list does not mean all items: [3, 5] keeps items whose parent
						// is 3 or 5, while [] keeps only items with no parent. A null list makes
						// Count() throw ArgumentNullException.
						var filtro = PredicateBuilder.True<MV_FiltrosParametrosItens>();
						if (codFiltrosParametros.Count() > 0)
								filtro = filtro.And(x => codFiltrosParametros.Contains((int)x.CodGeradorRelatoriosFiltrosParametros));
						else
								filtro = filtro.And(x => x.CodGeradorRelatoriosFiltrosParametros == null);

						// AsExpandable lets LinqKit expand the composed predicate so Entity
						// Framework can translate it to SQL.
						gruposGeradorRelatorios = gruposGeradorRelatorios.AsExpandable().Where(filtro);
            return gruposGeradorRelatorios;
        }
    }
}
