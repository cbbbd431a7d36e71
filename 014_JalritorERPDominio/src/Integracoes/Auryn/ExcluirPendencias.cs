using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Integracoes.Auryn
{
    /// <summary>
    /// Removes an order held as pending, with its item lines and checklist values.
    /// </summary>
    public class ExcluirPendencias
    {
        private DataBaseEntities _db;

        public ExcluirPendencias(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codAurynPendencias)
        {
            var pendencia = _db.TAB_AurynPendencias.Find(codAurynPendencias);
            if (pendencia == null)
                throw new RegraDeNegocioException("Pendência não foi encontrada para realizar a exclusão.");

            // The children hold required keys without cascade, so they go first.
            _db.TAB_AurynPendenciasProdutos.RemoveRange(_db.TAB_AurynPendenciasProdutos.Where(x => x.CodAurynPendencias == codAurynPendencias).ToList());
            _db.TAB_AurynPendenciasCheckListObjetos.RemoveRange(_db.TAB_AurynPendenciasCheckListObjetos.Where(x => x.CodAurynPendencias == codAurynPendencias).ToList());
            _db.TAB_AurynPendencias.Remove(pendencia);

            _db.SaveChanges();
        }
    }
}
