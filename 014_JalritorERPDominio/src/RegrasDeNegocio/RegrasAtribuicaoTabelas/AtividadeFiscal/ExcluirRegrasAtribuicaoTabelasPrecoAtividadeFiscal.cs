/*
 * Removes fiscal-activity links from price-table assignment rules, by one code or a list,
 * validating each link before removing it. With persisteEntidade false, the removals stay pending
 * in the context until a later SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal
{
    public class ExcluirRegrasAtribuicaoTabelasPrecoAtividadeFiscal
    {
        private DataBaseEntities _db;
        public ExcluirRegrasAtribuicaoTabelasPrecoAtividadeFiscal(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasAtividadeFiscal, bool persisteEntidade = true)
        {
            var taAtv = _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal.Find(codRegrasAtividadeFiscal);
            if (taAtv == null)            
                throw new RegraDeNegocioException($"Não foi possível remover, atividade fiscal da regra não encontrada.");

            taAtv.Validar(Util.TipoDeValidacao.Excluir, _db);
            _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal.Remove(taAtv);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codRegrasAtividadeFiscal, bool persisteEntidade = true)
        {
            // Each item is removed without saving, so the whole list is committed by one
            // SaveChanges. If a code is not found, the exception stops the loop, leaving earlier
            // removals pending and unsaved.
            foreach (var codAtv in codRegrasAtividadeFiscal)
                Excluir(codAtv, false);

            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
