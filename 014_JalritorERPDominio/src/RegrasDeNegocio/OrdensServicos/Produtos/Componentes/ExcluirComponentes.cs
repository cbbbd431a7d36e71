// Removes a component of a service order's product line, as ExcluirProdutosComponentes routes it; written
// like the order items' ExcluirComponentes.
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicos.Produtos.Componentes
{
    internal class ExcluirComponentes
    {
        private DataBaseEntities _db;

        public ExcluirComponentes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codOrdensServicosNewProdutosComponentes, bool persisteEntidade = true)
        {
            // Find looks the component up by its key. An unknown code throws
            // RegraDeNegocioException instead of silently removing nothing.
            TAB_OrdensServicosNewProdutosComponentes componente = _db.TAB_OrdensServicosNewProdutosComponentes.Find(codOrdensServicosNewProdutosComponentes);
            if (componente == null)
                throw new RegraDeNegocioException("Componente não foi encontrado para realizar a exclusão.");
            // The delete validation runs before Remove, so a failing check leaves the context
            // untouched.
            componente.Validar(TipoDeValidacao.Excluir, _db);
            _db.TAB_OrdensServicosNewProdutosComponentes.Remove(componente);
            // With persisteEntidade false the removal stays pending in _db until the caller saves.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
