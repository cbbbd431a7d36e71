/*
 * Removes state entries from price-table rules by key, either singly or as a list, through a
 * supplied or newly created context. Each entry is found, validated for deletion and marked as
 * removed. Saving happens only when persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF
{
    public class ExcluirRegrasAtribuicaoTabelasPrecoUF
    {
        DataBaseEntities _db;

        public ExcluirRegrasAtribuicaoTabelasPrecoUF(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void Excluir(int codRegrasUF, bool persisteEntidade = true)
        {
            // An unknown key gives null here, which turns into a business-rule exception.
            var smEstado = _db.TAB_RegrasAtribuicaoTabelasPrecoUF.Find(codRegrasUF);

            if (smEstado == null)
                throw new RegraDeNegocioException("Não foi possível remover, Estado não encontrado.");

            smEstado.Validar(Util.TipoDeValidacao.AoExcluir, _db);

            _db.TAB_RegrasAtribuicaoTabelasPrecoUF.Remove(smEstado);

            if (persisteEntidade)
                _db.SaveChanges();
        }

        public void Excluir(List<int> codRegrasUF, bool persisteEntidade = true)
        {
            foreach (var codRegraUF in codRegrasUF)
            {
                // Each item is removed without saving, so one SaveChanges below writes the whole
                // batch. The first missing key aborts the rest.
                this.Excluir(codRegraUF, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();
        }

    }
}
