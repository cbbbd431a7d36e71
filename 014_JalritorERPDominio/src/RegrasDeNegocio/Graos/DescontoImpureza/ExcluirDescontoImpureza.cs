/*
 * Deletes one impurity discount by code. It looks the row up in the context, throws a
 * RegraDeNegocioException if it is absent, runs the entity's Validar for deletion and then removes
 * it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza
{
    public sealed class ExcluirDescontoImpureza
    {
        private readonly DataBaseEntities _db;
        public ExcluirDescontoImpureza(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }
        public void Excluir(int codDescontoImpureza, bool persisteEntidade = true)
        {
            TAB_DescontosImpurezas tabDI = _db.TAB_DescontosImpurezas.Find(codDescontoImpureza);
            if (tabDI == null)
                ExceptionDescontoImpurezaNaoEncontrado();
            // Validar receives the deletion kind and the same context before anything is staged
            // for removal.
            tabDI.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_DescontosImpurezas.Remove(tabDI);
            // When persisteEntidade is false, the deletion stays staged until the caller saves the
            // shared context.
            if (persisteEntidade)
                _db.SaveChanges();
        }

        private void ExceptionDescontoImpurezaNaoEncontrado() => throw new RegraDeNegocioException("Não foi encontrado uma Tabela Desconto com esse Código.");
    }
}
