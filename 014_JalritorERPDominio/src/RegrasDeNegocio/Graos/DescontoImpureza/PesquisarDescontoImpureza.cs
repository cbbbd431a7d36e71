/*
 * Loads one impurity discount by primary key and never returns null; a missing code raises a
 * RegraDeNegocioException whose message includes the code searched.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza
{
    public sealed class PesquisarDescontoImpureza
    {
        private readonly DataBaseEntities _db;
        public PesquisarDescontoImpureza(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }
        public TAB_DescontosImpurezas Pesquisar(int codDescontoImpureza)
        {
            // Find can answer from entities the context already tracks before it queries the
            // database.
            TAB_DescontosImpurezas tabDescontoImpureza = _db.TAB_DescontosImpurezas.Find(codDescontoImpureza);
            if (tabDescontoImpureza == null)
                ExceptionDescontoImpurezaNaoEncontrado(codDescontoImpureza);
            return tabDescontoImpureza;
        }

        private void ExceptionDescontoImpurezaNaoEncontrado(int codDescontoImpureza) => throw new RegraDeNegocioException($"Desconto impureza {codDescontoImpureza} não encontrado!");
    }
}
