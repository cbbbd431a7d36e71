/*
 * Deletes one financial title with its cost-center and collection rows in a single context. The
 * title is found by code and validated for deletion, its child rows are removed through their own
 * deleters without saving, and then the title is removed. SaveChanges runs only when
 * persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Titulos
{
    public class ExcluirTitulos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A null context makes the class create and own a new one; passing the caller's context
        /// lets the deletion join that unit of work.
        /// </summary>
        public ExcluirTitulos(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int codTitulo, bool persisteEntidade)
        {
            var titulo = _db.TAB_FinanceiroTitulos.Find(codTitulo);

            if (titulo == null)
                throw new RegraDeNegocioException("Não foi possível remover, Título não encontrado.");

            titulo.Validar(Util.TipoDeValidacao.Excluir, _db);

            //Obtem sub códigos para excluir
            var codigosTitulosCentrosCustoExcluir = _db.TAB_FinanceiroTitulosCentrosCusto.Where(cc => cc.CodFinanceiroTitulos == codTitulo).Select(cc => cc.Cod).ToList();
            // The child deleter is called only when rows exist, and with false, so it does not
            // save before the title is removed.
            if (codigosTitulosCentrosCustoExcluir.Count() > 0)
                new TitulosCentrosCusto.ExcluirTitulosCentrosCusto(_db).Excluir(codigosTitulosCentrosCustoExcluir, false);

            var codigosTitulosCobrancaExcluir = _db.TAB_FinanceiroTitulosCobranca.Where(cob => cob.CodFinanceiroTitulos == codTitulo).Select(cob => cob.Cod).ToList();
            if (codigosTitulosCobrancaExcluir.Count() > 0)
                new TitulosCobranca.ExcluirTitulosCobranca(_db).Excluir(codigosTitulosCobrancaExcluir, false);

            //Exclui Títulos
            _db.TAB_FinanceiroTitulos.Remove(titulo);

            if (persisteEntidade)
            {
                _db.SaveChanges();
            }
        }        
    }
}
