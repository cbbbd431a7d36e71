/*
 * Lists the client-category entries attached to one price-table assignment rule. It joins each
 * link row to its category to get the description, in the same way as the fiscal-activity query
 * but over the category tables.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente
{
    public class ConsultarRegrasAtribuicaoTabelasPrecoCategoriaCliente
    {
        private DataBaseEntities _db;
        public ConsultarRegrasAtribuicaoTabelasPrecoCategoriaCliente(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns a deferred query ordered by link Cod that runs when enumerated, so the context
        /// must outlive it. The inner join drops links with no matching category, and an unknown
        /// codRegras gives an empty sequence.
        /// </summary>
        public IQueryable<MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente> CarregarDadosCategoriaCliente(int codRegras)
        {
            var entidades = from reAtv in _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente
                            join atv in _db.TAB_ClientesCategoria on reAtv.CodClientesCategoria equals atv.Cod
                            where reAtv.CodRegrasAtribuicaoTabelasPreco == codRegras
                            orderby reAtv.Cod
                            select new MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente
                            {
                                Cod = reAtv.Cod,
                                CodClientesCategoria = atv.Cod,
                                Descricao = atv.Descricao
                            };

            return entidades;
        }
    }
}
