/*
 * Builds a filtered, sorted query of agronomic prescriptions for state integration without running
 * it. ConsultaReceitas holds a DataBaseEntities context, and CarregarReceitas left-joins each
 * prescription to its integration record and to one matching invoice item. It then projects flat
 * MV_Receitas rows, adds LinqKit predicates from Filtros and applies a grid sort. The returned
 * IQueryable runs only when the caller enumerates it, so the context must still be alive then.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System;
using System.Linq;
using System.Web;
using LinqKit;
using Telerik.Web.UI;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.IntegracoesEstaduais
{
    public class ConsultaReceitas
    {
        private DataBaseEntities _db;
        public ConsultaReceitas(DataBaseEntities db)
        {
            _db = db;
        }

        public IQueryable<MV_Receitas> CarregarReceitas(Filtros filtros, string ordem = "", GridSortOrder direcaoOrdem = GridSortOrder.Descending)
        {
            // Both joins use DefaultIfEmpty, so a prescription with no integration row or no
            // invoice item still yields one row. Take(1) stops a prescription matched by several
            // items with the same Receituario and ART from repeating.
            var query = from rec in _db.agrotoxico_TAB_ReceitaAgronomica
                        from recInt in _db.agrotoxico_TAB_ReceitaAgronomicaIntegracoes.Where(x => x.CodReceitaAgronomica == rec.Cod).DefaultIfEmpty()
                        from notaItens in _db.TAB_NotasItens
                            .Where(x => x.Receituario == rec.NumeroReceita && x.ART == rec.NumeroArt).Take(1)
                        .DefaultIfEmpty()
                        select new MV_Receitas
                        {
                            // Null columns become 0, DateTime.MinValue or false, so the filters
                            // below compare plain values. Integrado is false when no integration
                            // row exists.
                            Cod = rec.Cod,
                            CodEmpresas = rec.CodEmpresas ?? 0,
                            CodResponsavelTecnico = rec.CodArt ?? 0,
                            Numero = rec.NumeroReceita,
                            DataEmissao = rec.DataEmissao ?? DateTime.MinValue,
                            CodClientes = rec.CodClientes ?? 0,
                            Cliente = rec.TAB_Clientes.Descricao,
                            CodNotas = notaItens.CodNotas ?? 0,
                            NumeroNota = notaItens != null ? notaItens.TAB_Notas.NumeroNota.ToString() : "",
                            Situacao = rec.Situacao,
                            Integrado = recInt != null && recInt.Integrado,
                            IntegradoCancelamento = recInt.IntegradoCancelamento ?? false,
                            DataIntegracao = recInt.DataIntegracao ?? DateTime.MinValue,
                            DataIntegracaoCancelamento = recInt.DataIntegracaoCancelamento ?? DateTime.MinValue,
                            Motivo = recInt.Motivo
                        };
            // Starting from True lets each And narrow the filter. Here And(a).Or(b) gives (a ||
            // b), and every later And wraps that whole pair.
            var predicate = PredicateBuilder.True<MV_Receitas>();

            // Situacao 0 selects pending work: "N" prescriptions not yet integrated, or "C" ones
            // integrated but with the cancellation not integrated. For example, a "C" row with
            // Integrado true and a null IntegradoCancelamento maps to false and lands here. Any
            // other value selects rows already sent.
            if (filtros.Situacao == 0)
            {
                predicate = predicate.And(x => x.Situacao == "N" && x.Integrado == false)
                    .Or(x => x.Situacao == "C" && x.Integrado == true && x.IntegradoCancelamento == false);
            }
            else
                predicate = predicate.And(x => x.Situacao == "N" && x.Integrado == true)
                    .Or(x => x.Situacao == "C" && x.IntegradoCancelamento == true);

            // Without a specific company, rows are limited through Contains to the codes from
            // Permissao.Empresas(0).
            if (filtros.CodEmpresas > 0)
                predicate = predicate.And(x => filtros.CodEmpresas == x.CodEmpresas);
            else
            {
                var queryEmpresaUsuario = new Permissao(this._db).Empresas(0);
                predicate = predicate.And(x => queryEmpresaUsuario.Contains(x.CodEmpresas));
            }

            if (filtros.CodResponsavelTecnico > 0)
                predicate = predicate.And(x => x.CodResponsavelTecnico == filtros.CodResponsavelTecnico);

            // DateTime.MinValue marks an unset bound, and both bounds are inclusive.
            if (filtros.DataInicio > DateTime.MinValue)
                predicate = predicate.And(x => x.DataEmissao >= filtros.DataInicio);

            if (filtros.DataFim > DateTime.MinValue)
                predicate = predicate.And(x => x.DataEmissao <= filtros.DataFim);

            // AsExpandable lets LinqKit expand the combined predicate into an expression that
            // Entity Framework can translate to SQL.
            query = query.AsExpandable().Where(predicate); 

            // Only these four column names get grid sorting. Any other value, including the empty
            // default, falls to the Situacao-based order.
            switch (ordem)
            {
                case "Numero":
                    query = direcaoOrdem == GridSortOrder.Ascending ? query.OrderBy(x => x.Numero) : query.OrderByDescending(x => x.Numero);
                    break;
                case "DataEmissao":
                    query = direcaoOrdem == GridSortOrder.Ascending ? query.OrderBy(x => x.DataEmissao) : query.OrderByDescending(x => x.DataEmissao);
                    break;
                case "CodClientes":
                    query = direcaoOrdem == GridSortOrder.Ascending ? query.OrderBy(x => x.CodClientes) : query.OrderByDescending(x => x.CodClientes);
                    break;
                case "Cliente":
                    query = direcaoOrdem == GridSortOrder.Ascending ? query.OrderBy(x => x.Cliente) : query.OrderByDescending(x => x.Cliente);
                    break;
                default:
                    // Pending lists show the oldest first and sent lists the newest first, with
                    // Numero breaking ties.
                    if (filtros.Situacao == 0)
                        query = query.OrderBy(x => x.DataEmissao).ThenBy(x => x.Numero);
                    else
                        query = query.OrderByDescending(x => x.DataEmissao).ThenByDescending(x => x.Numero);
                    break;
            }

            // Nothing has run yet, so the caller can still page or count before enumerating.
            return query;
        }
    }
}
