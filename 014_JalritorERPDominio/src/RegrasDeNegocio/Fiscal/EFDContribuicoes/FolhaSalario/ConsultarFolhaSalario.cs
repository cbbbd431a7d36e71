/*
 * Builds a deferred Entity Framework query over the TAB_EFDContribuicoesM350 table, projected into
 * MV_FolhaSalario, then narrowed by company and period filters and sorted by a column named in the
 * filters. The constructor either adopts a caller's DataBaseEntities or creates its own.
 * CarregarDados calls RetornaQuery for the base projection, then adds a LinqKit predicate and one
 * ordering. Nothing runs against the database until the returned IQueryable is enumerated, so the
 * context must still be alive then.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Data.Entity;
using LinqKit;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.FolhaSalario
{
    public class ConsultarFolhaSalario
    {

        /// <summary>
        /// Objeto que representa uma instância da Classe de conexão com o banco de dados
        /// </summary>
        private DataBaseEntities _db;

        #region Construtor
        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db">Contexto do banco de dados, se não informado um novo contexto irá ser criado</param>
        public ConsultarFolhaSalario(DataBaseEntities db = null)
        {
            // Passing an existing context lets this query share it with other operations;
            // otherwise a private context is created and kept for the object's lifetime.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }
        #endregion

        #region Carregar os dados

        /// <summary>
        /// Retorna uma consulta do cadastro de folha de salário
        /// </summary>
        /// <param name="filtros">Parâmetros com as informações para filtrar</param>
        /// <returns>Consulta com todas as informações localizadas</returns>
        public IQueryable<MV_FolhaSalario> CarregarDados(Filtros filtros)
        {
            IQueryable<MV_FolhaSalario> data = RetornaQuery();

            // Starting from an always-true predicate lets each optional filter be appended with
            // And; with no filters set, every row is kept.
            Expression<Func<MV_FolhaSalario, bool>> where = PredicateBuilder.True<MV_FolhaSalario>();


            // Zero or negative values mean no company filter.
            if (filtros.CodEmpresasMatriz > 0)
                where = where.And(x => x.CodEmpresasMatriz == filtros.CodEmpresasMatriz);

            // The comparison is <=, so this returns the given period and all earlier ones: a
            // filter of 202403 keeps rows with AnoMes 202403, 202402 and so on, not just one
            // month.
            if (filtros.AnoMes > 0)
                where = where.And(x => x.AnoMes <= filtros.AnoMes);

          
            // AsExpandable lets LinqKit expand the combined predicate into an expression Entity
            // Framework can translate to SQL.
            data = data.AsExpandable().Where(where);



            #region Ordenação

            string ordem = "";
            // Without a DirecaoOrdem, the named column sorts descending.
            SortDirection direcao = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem))
                ordem = filtros.Ordem;

            if (filtros.DirecaoOrdem != null)
                direcao = filtros.DirecaoOrdem.Value;

            switch (ordem)
            {
                case "Cod":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.Cod);
                    else
                        data = data.OrderByDescending(x => x.Cod);

                    break;

                case "CodEmpresasMatriz":

                    // Rows of the same company are always listed newest period first, whatever
                    // direction was asked for the company.
                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);
                    else
                        data = data.OrderByDescending(x => x.CodEmpresasMatriz).ThenByDescending(x => x.AnoMes);

                    break;

                // The Periodo key sorts on AnoMes.
                case "Periodo":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.AnoMes);
                    else
                        data = data.OrderByDescending(x => x.AnoMes);

                    break;

             
                case "ValorTotalBaseCalculo":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.ValorTotalBaseCalculo);
                    else
                        data = data.OrderByDescending(x => x.ValorTotalBaseCalculo);

                    break;

                case "ValorTotalContribuicaoFolhaSalario":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.ValorTotalContribuicaoFolhaSalario);
                    else
                        data = data.OrderByDescending(x => x.ValorTotalContribuicaoFolhaSalario);

                    break;

                case "ValorTotalExclusaoBaseCalculo":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.ValorTotalExclusaoBaseCalculo);
                    else
                        data = data.OrderByDescending(x => x.ValorTotalExclusaoBaseCalculo);

                    break;

                case "ValorTotalFolhaSalario":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.ValorTotalFolhaSalario);
                    else
                        data = data.OrderByDescending(x => x.ValorTotalFolhaSalario);

                    break;    
                
                case "AliquotaPIS":

                    if (direcao == SortDirection.Ascending)
                        data = data.OrderBy(x => x.AliquotaPIS);
                    else
                        data = data.OrderByDescending(x => x.AliquotaPIS);

                    break;

                default:

                    // An empty or unknown Ordem falls here and ignores the direction: latest
                    // AnoMes first, then company ascending.
                    data = data.OrderByDescending(x => x.AnoMes).ThenBy(x => x.CodEmpresasMatriz);

                    break;
            }
            #endregion

            // The query is returned unexecuted; the caller enumerates or pages it.
            return data;
        }

        private IQueryable<MV_FolhaSalario> RetornaQuery()
        {
            // The projection runs in SQL, so only these columns are read; MV_FolhaSalario members
            // not assigned here, such as Edit, keep their defaults.
            var data = _db.TAB_EFDContribuicoesM350.Select(a => new MV_FolhaSalario
            {
                Cod = a.Cod,
                CodEmpresasMatriz = a.CodEmpresasMatriz,
                AnoMes = a.AnoMes,   
                ValorTotalBaseCalculo = a.ValorTotalBaseCalculo,
                ValorTotalContribuicaoFolhaSalario = a.ValorTotalContribuicaoFolhaSalario,
                ValorTotalExclusaoBaseCalculo = a.ValorTotalExclusaoBaseCalculo,
                ValorTotalFolhaSalario = a.ValorTotalFolhaSalario,
                AliquotaPIS = a.AliquotaPIS
            });
            return data;
        }
        #endregion
    }
}
