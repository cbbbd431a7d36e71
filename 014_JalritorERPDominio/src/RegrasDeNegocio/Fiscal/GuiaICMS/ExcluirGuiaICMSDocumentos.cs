/*
 * Deletes guide-document links. The single-code overload finds the row, throws if it is missing,
 * runs removal validation and removes it. The list overload calls it for each code without saving,
 * then saves once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class ExcluirGuiaICMSDocumentos
    {
        private DataBaseEntities _db;

        public ExcluirGuiaICMSDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codigo, bool persisteEntidade = true)
        {
            var entidade = _db.TAB_ICMGuiasDocumentos.Find(codigo);
            if (entidade == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Documento referenciado não encontrado para realizar a exclusão.");

            // Validar runs before Remove, so an exception from it leaves the row still tracked as
            // it was.
            entidade.Validar(Util.TipoDeValidacao.Remocao, _db);

            _db.TAB_ICMGuiasDocumentos.Remove(entidade);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codigos, bool persisteEntidade = true)
        {
            foreach (var codigo in codigos)
            {
                Excluir(codigo, false);
            }

            // An empty list saves nothing. A null list throws in the foreach.
            if (persisteEntidade && codigos.Count() > 0)
                _db.SaveChanges();
        }
    }
}
