/*
 * Removes client links from price-table rules by key, either one at a time or as a list, through a
 * context that is either passed in or created by the constructor. Each removal finds the row, runs
 * its delete validation and then marks it as removed. A flag decides whether to save, so several
 * removals can share one SaveChanges.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes
{
    public class ExcluirRegrasAtribuicaoTabelasPrecoClientes
    {
        DataBaseEntities _db;

        public ExcluirRegrasAtribuicaoTabelasPrecoClientes(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasClientes, bool persisteEntidade = true)
        {
            // Find checks the context's tracked entities before it queries the database.
            var smcliente = _db.TAB_RegrasAtribuicaoTabelasPrecoClientes.Find(codRegrasClientes);

            if (smcliente == null)
                throw new RegraDeNegocioException("Não foi possível remover, cliente da regra não encontrado");

            smcliente.Validar(Util.TipoDeValidacao.AoExcluir, _db);

            _db.TAB_RegrasAtribuicaoTabelasPrecoClientes.Remove(smcliente);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codRegrasClientes, bool persisteEntidade = true)
        {
            foreach (var codRegraCliente in codRegrasClientes)
            {
                // Passing false defers saving, so the whole list is written by the single
                // SaveChanges below. A missing key throws and stops the loop, and nothing is saved
                // here.
                this.Excluir(codRegraCliente, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }

    }
}
