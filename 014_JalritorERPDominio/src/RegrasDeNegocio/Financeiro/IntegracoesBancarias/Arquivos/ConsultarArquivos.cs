/*
 * Builds a deferred, filtered and sorted query over imported bank-integration files and projects
 * each row into MV_Arquivos. When the filter names a bank, CarregarDados keeps only that bank.
 * Otherwise it keeps the Finnet banks that Permissao returns for the same context. It then limits
 * rows to an import-date range compared by whole day. Nothing runs until the caller enumerates the
 * result, so paging or extra filters added later become part of the same SQL.
 */
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.UI.WebControls;
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Bancos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Arquivos
{
    public class ConsultarArquivos
    {
        /// <summary>
        /// When the constructor gets null it creates its own context, and this class never disposes
        /// it.
        /// </summary>
        private DataBaseEntities _db;
        public ConsultarArquivos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Any ordem other than the three named keys, including the default empty string, uses a
        /// fixed ascending order and ignores direcaoOrdem.
        /// </summary>
        public IQueryable<MV_Arquivos> CarregarDados(MV_Filtros filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var resultado = _db.TAB_FinanceiroIntegracoesBancosArquivos
                               .Select(arq => new MV_Arquivos
                               {
                                   Cod = arq.Cod,
                                   CodBancos = arq.CodBancos,
                                   Arquivo = arq.Arquivo,
                                   Descricao = arq.Descricao,
                                   DataImportacao = arq.DataImportacao,
                               });


            // Starting from an always-true predicate lets each condition below be ANDed on the
            // same way.
            var query = PredicateBuilder.True<MV_Arquivos>();
            var dataInicial = filtros.DataInicial.Date();
            var dataFinal = filtros.DataFinal.Date();
            if (filtros.CodBancos > 0)
            {
                query = query.And(x => x.CodBancos == filtros.CodBancos);
            }
            else
            {
                var filtro = new MV_BancosFiltros
                {
                    TipoDeIntermediadorPagamento = TipoDeIntermediadorPagamento.Finnet
                };
                // ToList runs the permission query now, so Contains becomes a list of constants in
                // the SQL; if no Finnet bank is permitted the list is empty and no rows match.
                var codigosBancos = new Permissao(_db).BancosPermissoes(filtro).Select(x => x.Cod).ToList();

                query = query.And(x => codigosBancos.Contains(x.CodBancos));
            }
            // Both sides are cut to the day, so the range includes whole days: with both dates on
            // the same day, a file imported at 23:59 that day still matches.
            query = query.And(x => DbFunctions.TruncateTime(x.DataImportacao) >= DbFunctions.TruncateTime(dataInicial) && DbFunctions.TruncateTime(x.DataImportacao) <= DbFunctions.TruncateTime(dataFinal));
            // AsExpandable lets LinqKit rewrite the combined predicate into a form Entity
            // Framework can translate.
            resultado = resultado.AsExpandable().Where(query);

            switch (ordem)
            {
                case "Nome":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        resultado = resultado.OrderBy(x => x.Descricao);
                    }
                    else
                    {
                        resultado = resultado.OrderByDescending(x => x.Descricao);
                    }
                    break;
                case "DataImportacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        resultado = resultado.OrderBy(x => DbFunctions.TruncateTime(x.DataImportacao));
                    }
                    else
                    {
                        resultado = resultado.OrderByDescending(x => DbFunctions.TruncateTime(x.DataImportacao));
                    }
                    break;
                // Sorts by time of day alone, so in ascending order a file imported at 08:00 on a
                // later day comes before one imported at 15:00 on an earlier day.
                case "HoraImportacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                    {
                        resultado = resultado.OrderBy(x => x.DataImportacao.Hour)
                                             .ThenBy(x => x.DataImportacao.Minute)
                                             .ThenBy(x => x.DataImportacao.Second);
                    }
                    else
                    {
                        resultado = resultado.OrderByDescending(x => x.DataImportacao.Hour)
                                             .ThenByDescending(x => x.DataImportacao.Minute)
                                             .ThenByDescending(x => x.DataImportacao.Second);
                    }
                    break;
                default:
                    // Cod breaks ties between files with the same import timestamp.
                    resultado = resultado.OrderBy(x => x.DataImportacao).ThenBy(x => x.Cod);
                    break;
            }
            return resultado;
        }
    }
}
