/*
 * Inserts or updates expense records from the integration in the TAB_DespesasVexpenses table,
 * matching on Numero. The public list overload passes each item, in order, to the private
 * single-item method. That method loads the row or builds a new one, copies and converts the
 * fields, validates, adds rows that are not yet in the table, and saves only when asked. Rows
 * whose CodFinanceiroTitulos already has a value come back unchanged. All calls share one context,
 * so with persisteEntidade false the changes stay pending until something calls SaveChanges on
 * that same context.
 */
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;
using Jalritor.Integracoes.VExpenses.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;
using System.Linq;
using System;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses
{
    public class GravarDespesas
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Uses the supplied context when one is given, so callers can group these writes with
        /// their own pending changes; otherwise it creates a private one.
        /// </summary>
        public GravarDespesas(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        /// <summary>
        /// There is no per-item catch, so the first exception stops the loop. With persisteEntidade
        /// true, the items before it are already saved.
        /// </summary>
        public void Gravar(List<Despesas> despesas, bool persisteEntidade)
        {
            foreach (Despesas despesa in despesas)
            {
                Gravar(despesa, persisteEntidade);
            }
        }

        private TAB_DespesasVexpenses Gravar(Despesas despesa, bool persisteEntidade)
        {
            TAB_DespesasVexpenses despesaEntidade = new TAB_DespesasVexpenses();
            try
            {
                // Looks up the stored row by Numero. If several rows match, FirstOrDefault takes
                // the first.
                despesaEntidade = _db.TAB_DespesasVexpenses.FirstOrDefault(x => x.Numero == despesa.Numero);
                if (despesaEntidade == null)
                {
                    despesaEntidade = new TAB_DespesasVexpenses();
                    despesaEntidade.Numero = despesa.Numero;
                }
                else
                {
                    // A row with CodFinanceiroTitulos set is returned before any field is
                    // overwritten, validated or saved.
                    if (despesaEntidade.CodFinanceiroTitulos.HasValue)
                        return despesaEntidade;
                }
                despesaEntidade.CodFuncionarios = despesa.CodFuncionarios;
                despesaEntidade.Data = ConversorHelper.Date(despesa.Data);
                despesaEntidade.CodPlanoContas = despesa.CodPlanoContas;
                despesaEntidade.Valor = ConversorHelper.Decimal(despesa.Valor);
                despesaEntidade.Descricao = despesa.Descricao;
                despesaEntidade.Observacao = despesa.Observacao;
                despesaEntidade.CodCentroCustos = despesa.CodCentroCustos;
                despesaEntidade.CodFormaPagamento = despesa.CodFormaPagamento;
                despesaEntidade.DescricaoFormaPagamento = despesa.DescricaoFormaPagamento;
                despesaEntidade.UrlImagem = despesa.UrlImagem;

                // Validation runs after all fields are copied and before a new row is attached, so
                // a failing check leaves a new entity out of the context.
                despesaEntidade.Validar(TipoDeValidacao.Geral, _db);

                // This queries the database again rather than reusing the earlier result. An
                // existing row is already tracked, so only rows not found get Add.
                if (_db.TAB_DespesasVexpenses.FirstOrDefault(d => d.Numero == despesa.Numero) == null)
                {
                    _db.TAB_DespesasVexpenses.Add(despesaEntidade);
                }

                if (persisteEntidade)
                {
                    _db.SaveChanges();
                }

            }
            catch (RegraDeNegocioException ex)
            {
                // Rethrows with the same message and the original as inner exception. Other
                // exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
            return despesaEntidade;
        }
    }
}
