/*
 * Deletes conformity term lotes by code, one at a time or as a list. Each lote is looked up,
 * validated for exclusion and marked removed on the shared context. The list overload saves at
 * most once, at the end.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermosDeConformidade
{
    public class ExcluirTermosDeConformidadeLotes
    {
        DataBaseEntities _db;
        public ExcluirTermosDeConformidadeLotes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Throws RegraDeNegocioException when the code is not found or validation rejects the
        /// deletion. With persisteEntidade false nothing is written.
        /// </summary>
        public void Excluir(int codLoteTermoConformidade, bool persisteEntidade)
        {
            TAB_SementesTermosConformidadeLotes termoCoformidadeLote = _db.TAB_SementesTermosConformidadeLotes.Find(codLoteTermoConformidade);
            if (termoCoformidadeLote == null)
                throw new RegraDeNegocioException("Não foi possível remover, Lote de Termo de Conformidade não encontrado.");

            termoCoformidadeLote.Validar(Util.TipoDeValidacao.Exclusao, _db);

            _db.TAB_SementesTermosConformidadeLotes.Remove(termoCoformidadeLote);
            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }

        /// <summary>
        /// Excluí lotes de Termos de Conformidade, passando uma lista de códigos
        /// </summary>
        public void Excluir(List<int> codTermosConformidade, bool persisteEntidade = true)
        {
            foreach (int cod in codTermosConformidade)
            {
                // Passes false so that no save happens per item. An empty list removes nothing but
                // still calls SaveChanges when persisteEntidade is true.
                Excluir(cod, false);
            }

            if (persisteEntidade) _db.SaveChanges();
        }
    }
}
