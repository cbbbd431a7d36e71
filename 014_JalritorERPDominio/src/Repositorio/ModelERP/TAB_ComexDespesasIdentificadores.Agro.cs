// Validation ExcluirDespesasIdentificadores (RegrasDeNegocio/Comex) runs before removing an expense
// identifier.
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ComexDespesasIdentificadores : EntidadeRN
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        /// <summary>
        /// The map does not cascade the removal to the identifier's expenses: while any is linked
        /// the identifier stays.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            if (_db.TAB_ComexDespesasIdentificadoresDespesas.Any(x => x.CodComexDespesasIdentificadores == Cod))
                _inconformidades.Add(new RegraInvalida("Não é possível excluir, existem despesas vinculadas a este identificador.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ComexDespesasIdentificadores>(x => x.Cod)));
        }
    }
}
