/*
 * Inserts or updates one activity–plot link from an MV_AtividadesTalhoes. A positive
 * CodAtividadesTalhoes loads the existing row for editing; otherwise a new entity is built. The
 * entity is validated against the context before it is marked modified or added, and SaveChanges
 * can be left to the caller through persisteEntidade.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgro;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agro.AtividadesTalhoes
{
    public class GravarAtividadesTalhoes
    {
        DataBaseEntities _db;

        public GravarAtividadesTalhoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Returns the tracked entity, so a caller that deferred saving can still use it before
        /// committing.
        /// </summary>
        public agro_TAB_AtividadesTalhoes Gravar(MV_AtividadesTalhoes mvAtividadesTalhoes, bool persisteEntidade = true)
        {
            try
            {
                var entidadeAtividadeTalhao = new agro_TAB_AtividadesTalhoes();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.Adicionar;

                // For example, CodAtividadesTalhoes 7 loads row 7 and validates it as Alterar. A
                // value of 0 or below builds a new entity and validates it as Adicionar.
                if (mvAtividadesTalhoes.CodAtividadesTalhoes > 0)
                {
                    entidadeAtividadeTalhao = _db.agro_TAB_AtividadesTalhoes.Find(mvAtividadesTalhoes.CodAtividadesTalhoes);

                    if (entidadeAtividadeTalhao == null)
                        throw new RegraDeNegocioException("Talhão não encontrado para ser editado.");

                    tipoDeValidacao = TipoDeValidacao.Alterar;
                }
                else
                {
                    // CodAtividades is set only on insert. An update keeps the row's existing
                    // activity even when the model carries a different one.
                    entidadeAtividadeTalhao.CodAtividades = mvAtividadesTalhoes.CodAtividades;
                }

                // A null CodTalhoes becomes 0 before validation. Area is copied as-is, including
                // null.
                entidadeAtividadeTalhao.CodTalhoes = mvAtividadesTalhoes.CodTalhoes ?? 0;
                entidadeAtividadeTalhao.Area = mvAtividadesTalhoes.Area;
               
                // Validation runs before the new entity is added to the set, so a rejected new row
                // never enters the context.
                entidadeAtividadeTalhao.Validar(tipoDeValidacao, _db);

                //Altera o status da entidadeAtividadeTalhao
                if (mvAtividadesTalhoes.CodAtividadesTalhoes > 0)
                    _db.Entry(entidadeAtividadeTalhao).State = EntityState.Modified;
                else
                    _db.agro_TAB_AtividadesTalhoes.Add(entidadeAtividadeTalhao);

                //Se for para persistir a entidade
                if (persisteEntidade)
                    _db.SaveChanges();

                return entidadeAtividadeTalhao;
            }
            catch (RegraDeNegocioException x)
            {
                // The business exception is rethrown with the same message and the original as its
                // inner exception. Other exception types pass through unchanged.
                throw new RegraDeNegocioException(x.Message, x);
            }
        }
    }
}
