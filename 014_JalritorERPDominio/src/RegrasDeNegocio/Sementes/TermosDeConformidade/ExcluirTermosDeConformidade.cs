/*
 * Deletes one conformity term together with all of its lotes. Each lote goes through
 * ExcluirTermosDeConformidadeLotes on the same context, so the term and its lotes are removed by a
 * single SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class ExcluirTermosDeConformidade
    {
        DataBaseEntities _db;
        public ExcluirTermosDeConformidade(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws RegraDeNegocioException when the term does not exist or fails exclusion
        /// validation. When persisteEntidade is false, the removals stay pending in the context for
        /// the caller to save.
        /// </summary>
        public void Excluir(int codTermoConformidade, bool persisteEntidade)
        {
            TAB_SementesTermosConformidade termoConformidade = _db.TAB_SementesTermosConformidade.Find(codTermoConformidade);
            if (termoConformidade == null)
                throw new RegraDeNegocioException("Não foi possível remover, Termo de Conformidade não encontrado.");

            termoConformidade.Validar(Util.TipoDeValidacao.Exclusao, _db);

            // The lote codes are read before anything is removed. If a lote is missing or fails
            // validation, an exception leaves earlier removals tracked but unsaved.
            var codTermosConformidadeLotes = _db.TAB_SementesTermosConformidadeLotes.Where(l => l.CodSementesTermosConformidade == codTermoConformidade).Select(l => l.Cod).ToList();
            new ExcluirTermosDeConformidadeLotes(_db).Excluir(codTermosConformidadeLotes, false);

            _db.TAB_SementesTermosConformidade.Remove(termoConformidade);
            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }
    }
}
