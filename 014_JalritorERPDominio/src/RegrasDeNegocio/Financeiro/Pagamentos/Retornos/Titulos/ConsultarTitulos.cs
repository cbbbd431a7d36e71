/*
 * Narrows a query of bank-return title rows using the filter object given at construction.
 * AplicarFiltrosConsulta builds one LinqKit predicate, ANDs a bank condition and then conditions
 * chosen by the panel type, and returns the filtered query. The context passed in, or a new one,
 * also serves the bank permission lookup.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Entidades;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.IntegracoesBancarias.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Entidades;
using System;
using System.Data.Entity;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Retornos.Titulos
{
    /// <summary>
    /// Classe de regras com consultas para os registros de retorno de títulos
    /// </summary>
    public class ConsultarTitulos
    {
        /// <summary>
        /// Contexto
        /// </summary>
        private DataBaseEntities _db;

        /// <summary>
        /// Filtros para consulta
        /// </summary>
        private MV_Filtros _filtros;

        /// <summary>
        /// Contrutor padrão da classe
        /// </summary>
        /// <param name="db">Base de dados</param>
        public ConsultarTitulos(MV_Filtros filtros, DataBaseEntities db = null)
        {
            // When no context is passed, a new DataBaseEntities is created and used for the bank
            // permission lookup.
            _db = db ?? new DataBaseEntities();
            _filtros = filtros;
        }

        /// <summary>
        /// Aplica os filtros da consulta
        /// </summary>
        /// <param name="query"></param>
        /// <returns></returns>
        private IQueryable<MV_TitulosRetorno> AplicarFiltrosConsulta(IQueryable<MV_TitulosRetorno> query)
        {
            // Starting from True makes each And a plain restriction, so with no conditions added
            // every row passes.
            var predicate = PredicateBuilder.True<MV_TitulosRetorno>();

            DateTime dataInicial = _filtros.DataInicial.Date();
            DateTime dataFinal = _filtros.DataFinal.Date();

            // A chosen bank with a positive code restricts rows to that bank alone. Otherwise rows
            // are limited to the codes of the banks BancosPermissoes returns for a filter
            // requiring a payment agreement.
            if (_filtros.TAB_Bancos != null && _filtros.TAB_Bancos.Cod > 0)
                predicate = predicate.And(x => x.CodBancos == _filtros.TAB_Bancos.Cod);
            else
            {
                MV_BancosFiltros f = new MV_BancosFiltros 
                {
                    PossuiConvenioPagamento = true
                };

                // ToList materialises the codes so the later Contains goes to the database as a
                // list of constants; an empty list matches no row.
                var codigosBancos = new Permissao(_db).BancosPermissoes(f).Select(x => x.Cod).ToList();
                predicate = predicate.And(x => codigosBancos.Contains(x.CodBancos));
            }

            switch (_filtros.TipoPainelRetornos)
            {
                case TipoPainelRetornos.Boletos:
                    // TruncateTime on both sides compares calendar days, so a payment at 23:59 on
                    // the final day still falls inside the inclusive range.
                    predicate = predicate.And(x => DbFunctions.TruncateTime(x.DataPagamento) >= DbFunctions.TruncateTime(dataInicial) && DbFunctions.TruncateTime(x.DataPagamento) <= DbFunctions.TruncateTime(dataFinal));
                    break;

                case TipoPainelRetornos.Manutencao:
                    if (!string.IsNullOrWhiteSpace(_filtros.NomeArquivo))
                        predicate = predicate.And(x => x.NomeArquivo.Contains(_filtros.NomeArquivo));

                    // MinValue means no import date was chosen, so the day filter is skipped.
                    if (_filtros.DataImportacao != DateTime.MinValue)
                        predicate = predicate.And(x => DbFunctions.TruncateTime(x.DataImportacao) == DbFunctions.TruncateTime(_filtros.DataImportacao));
                    break;
            }

            // AsExpandable lets LinqKit expand the combined predicate before Entity Framework
            // translates it.
            return query.AsExpandable().Where(predicate);
        }
    }
}
