/*
 * Deletes one impurity-discount weight band by code and throws a RegraDeNegocioException when the
 * code is not found.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos
{
    public sealed class ExcluirDescontoImpurezaFaixaPesos
    {
        private readonly DataBaseEntities _db;
        public ExcluirDescontoImpurezaFaixaPesos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }
        /// <summary>
        /// With persisteEntidade false, the removal is only staged in the shared context, and the
        /// caller must call SaveChanges for it to reach the database.
        /// </summary>
        public void Excluir(int codDescontoImpurezaFaixaPesos, bool persisteEntidade = true)
        {
            TAB_DescontosImpurezasFaixaPesos tabDIFP = _db.TAB_DescontosImpurezasFaixaPesos.Find(codDescontoImpurezaFaixaPesos);
            // The helper always throws, so Remove is never reached with null.
            if (tabDIFP == null)
                ExceptionDescontoImpurezaFaixaPesosNaoEncontrado();
            _db.TAB_DescontosImpurezasFaixaPesos.Remove(tabDIFP);
            if (persisteEntidade)
                _db.SaveChanges();
        }

        private void ExceptionDescontoImpurezaFaixaPesosNaoEncontrado() => throw new RegraDeNegocioException("Não foi encontrado um Desconto Impureza com esse Código.");
    }
}
