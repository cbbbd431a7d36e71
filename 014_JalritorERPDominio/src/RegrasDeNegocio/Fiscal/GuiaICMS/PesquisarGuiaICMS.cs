/*
 * Loads a guide by its key on an optional shared context and turns a missing row into a
 * business-rule exception. Callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS
{
    public class PesquisarGuiaICMS
    {
        private DataBaseEntities _db;

        public PesquisarGuiaICMS(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Pesquisa uma guia na base de dados pelo seu código
        /// </summary>
        public TAB_ICMGuias Pesquisar(int cod)
        {
            var entidade = _db.TAB_ICMGuias.Find(cod);
            // Find returns null when there is no row with that key. It is converted here so every
            // caller gets the same message.
            if (entidade == null)
                throw new Util.UI.Mensagens.Exception.RegraDeNegocioException("Guia pesquisada não foi encontrada.");

            return entidade;
        }
    }
}
