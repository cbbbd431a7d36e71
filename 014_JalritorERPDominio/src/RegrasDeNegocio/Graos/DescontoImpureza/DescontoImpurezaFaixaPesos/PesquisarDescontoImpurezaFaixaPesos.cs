/*
 * Looks up one weight-range row of an impurity discount by key. A missing row becomes a
 * RegraDeNegocioException whose message carries the requested code, so Pesquisar never returns
 * null. A context may be passed in to share tracking with other operations; otherwise a new one is
 * created.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.DescontoImpurezaFaixaPesos
{
    public sealed class PesquisarDescontoImpurezaFaixaPesos
    {
        private readonly DataBaseEntities _db;

        public PesquisarDescontoImpurezaFaixaPesos(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        public TAB_DescontosImpurezasFaixaPesos Pesquisar(int codDescontoImpurezaFaixaPesos)
        {
            var descontoImpureza = _db.TAB_DescontosImpurezasFaixaPesos.Find(codDescontoImpurezaFaixaPesos);

            if (descontoImpureza == null)
                ExceptionDescontoImpurezaNaoEncontrado(codDescontoImpurezaFaixaPesos);

            return descontoImpureza;
        }

        private void ExceptionDescontoImpurezaNaoEncontrado(int codDescontoImpurezaFaixaPesos)
        {
            throw new RegraDeNegocioException(string.Format("Tabela Desconto {0} não encontrado!", codDescontoImpurezaFaixaPesos));
        }
    }
}
