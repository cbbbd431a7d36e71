/*
 * Loads one withheld-at-source row by its key, using a supplied context or a new one.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.ValoresRetidosFonte
{
    public class PesquisarValoresRetidosFonte
    {
        DataBaseEntities _db;

        public PesquisarValoresRetidosFonte(DataBaseEntities db = null)
        {
            if (db is object)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_EFDContribuicoesSaldosValoresRetidosFonte Pesquisar(int cod)
        {
            // Find returns the entity already tracked by the context when there is one. A missing
            // row throws RegraDeNegocioException with a message that refers to exclusion.
            var registro = _db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Find(cod);

            if (registro is null)
                throw new RegraDeNegocioException("Registro para Exclusão de Valor Retido na Fonte pesquisado não foi encontrado.");

            return registro;
        }
    }
}
