/*
 * Removes NCM rows of PIS/COFINS rules by row key, singly or as a list. Each row is found, a
 * missing one raises RegraDeNegocioException, and the deletion is validated before the row is
 * marked removed. Saving happens only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.NCM
{
    public class ExcluirRegrasPisCofinsNCM
    {
        private DataBaseEntities _db;

        public ExcluirRegrasPisCofinsNCM(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public void Excluir(int ncmRegrasPisCofins, bool persisteEntidade = true)
        {
            var TAB_RegrasPisCofinsNCM = _db.TAB_RegrasPisCofinsNCM.Find(ncmRegrasPisCofins);

            if (TAB_RegrasPisCofinsNCM == null)
                throw new RegraDeNegocioException("Não foi possível remover, NCM da regra Pis/Cofins não encontrada");

            // Validation runs before Remove, so a rejected row is never marked for deletion.
            TAB_RegrasPisCofinsNCM.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_RegrasPisCofinsNCM.Remove(TAB_RegrasPisCofinsNCM);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        /// <summary>
        /// Despite its name, the list holds NCM row keys, not rule keys; each is passed to the
        /// single-key Excluir.
        /// </summary>
        public void Excluir(List<int> codRegrasPisCofins, bool persisteEntidade = true)
        {
            foreach (var item in codRegrasPisCofins)
            {
                // Saving is deferred to one SaveChanges for the whole list. An exception midway
                // leaves earlier removals pending in the context.
                Excluir(item, false);
            }
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
