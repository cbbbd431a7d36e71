/*
 * Records a new history entry for an activity by comparing the incoming fields with the most
 * recent stored entry for the same activity code. A field is taken from the input when it is
 * non-null and differs from the previous entry. Otherwise the previous value is carried over, so
 * each new row holds a full snapshot of the five text fields. Nothing is added when no field
 * changed. The context is shared with the caller when one is passed in, so several writes can be
 * committed together.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;
using System;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades
{
    public class GravarAtividadesHistorico
    {
        /// <summary>
        /// Used both to read the previous entry and to add the new one; when passed in by the
        /// caller, the caller decides when changes are committed.
        /// </summary>
        DataBaseEntities _db;
        /// <summary>
        /// A null argument makes the instance create and use its own context.
        /// </summary>
        public GravarAtividadesHistorico(DataBaseEntities db = null)
        {
            if (db == null) this._db = new DataBaseEntities();
            else this._db = db;
        }

        /// <summary>
        /// Metodo responsavel por gravar o historico de atividades.
        /// </summary>
        /// <param name="atividadesHistorico">Informações do historico</param>
        /// <param name="PersisteEntidade">Define se persiste ou não a entidade, quando informado FALSE não faz o commit na base</param>
        /// <returns>O historico gravado, ou null quando não houve alteração</returns>
        public crm_TAB_AtividadesHistorico Gravar(AtividadesHistorico atividadesHistorico, bool PersisteEntidade = true)
        {
            try
            {
                bool validacao = false;
                // When no earlier entry exists, an empty one is used, so every informed field counts
                // as a change.
                var historico = RetornaHistoricoAnterior(atividadesHistorico.CodAtividades) ?? new HistoricoAnterior();
                var entidade = new crm_TAB_AtividadesHistorico();
                entidade.CodAtividades = atividadesHistorico.CodAtividades;
                entidade.CodUsuarios = atividadesHistorico.CodUsuarios;
                // Comparison is exact string equality, so a difference only in case or spacing
                // still counts as a change. A null input field keeps the previous value. For
                // example, previous Titulo "A" with input "A" copies "A" and leaves validacao
                // false, while input "B" stores "B" and sets validacao true.
                if (atividadesHistorico.Titulo != null && !atividadesHistorico.Titulo.Equals(historico.Titulo))
                {
                    entidade.Titulo = atividadesHistorico.Titulo;
                    validacao = true;
                }
                else entidade.Titulo = historico.Titulo;
                if (atividadesHistorico.Descricao != null && !atividadesHistorico.Descricao.Equals(historico.Descricao))
                {
                    entidade.Descricao = atividadesHistorico.Descricao;
                    validacao = true;
                }
                else entidade.Descricao = historico.Descricao;
                if (atividadesHistorico.DescricaoInterna != null && !atividadesHistorico.DescricaoInterna.Equals(historico.DescricaoInterna))
                {
                    entidade.DescricaoInterna = atividadesHistorico.DescricaoInterna;
                    validacao = true;
                }
                else entidade.DescricaoInterna = historico.DescricaoInterna;
                if (atividadesHistorico.Analise != null && !atividadesHistorico.Analise.Equals(historico.Analise))
                {
                    entidade.Analise = atividadesHistorico.Analise;
                    validacao = true;
                }
                else entidade.Analise = historico.Analise;
                if (atividadesHistorico.Solucao != null && !atividadesHistorico.Solucao.Equals(historico.Solucao))
                {
                    entidade.Solucao = atividadesHistorico.Solucao;
                    validacao = true;
                }
                else entidade.Solucao = historico.Solucao;

                // Runs before the no-change check, so a validation failure is thrown even when the
                // call would otherwise return null.
                entidade.Validar(TipoDeValidacao.Cadastro, _db);

                // The entity is validated before this check and added to the context only when a
                // field changed.
                if (!validacao) return null;
                _db.crm_TAB_AtividadesHistorico.Add(entidade);

                // With PersisteEntidade false the entity is only added to the context, and it is
                // written when the owner of the context later calls SaveChanges.
                if (PersisteEntidade) _db.SaveChanges();

                return entidade;
            }
            catch (RegraDeNegocioException e)
            {
                // Rethrown with the same message and the original as inner exception; exceptions
                // of other types propagate unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Projects the entries of the activity, orders them by Data descending and takes the
        /// first, returning null when the activity has no history yet.
        /// </summary>
        private HistoricoAnterior RetornaHistoricoAnterior(int codAtividades)
        {
            return _db.crm_TAB_AtividadesHistorico.Where(hist => hist.CodAtividades == codAtividades)
                .Select(hist => new HistoricoAnterior()
                {
                    Titulo = hist.Titulo,
                    Descricao = hist.Descricao,
                    DescricaoInterna = hist.DescricaoInterna,
                    Analise = hist.Analise,
                    Solucao = hist.Solucao,
                    Data = hist.Data
                })
                .OrderByDescending(x => x.Data)
                .Take(1)
                .FirstOrDefault();
        }

        /// <summary>
        /// Holds only the fields needed to compare against the input, plus Data for ordering.
        /// </summary>
        class HistoricoAnterior
        {
            public string Titulo { get; set; }
            public string Descricao { get; set; }
            public string DescricaoInterna { get; set; }
            public string Analise { get; set; }
            public string Solucao { get; set; }
            public DateTime Data { get; set; }
        }
    }
}
