// Members of TAB_ProdutosPrecosTipos that the product importer (RegrasDeNegocio/ImportadorDados/Produtos) reads and writes;
// the map leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosPrecosTipos : EntidadeRN, IEntidade
    {

        /// <summary>
        /// Runs the validation of the given kind through the rule base (EntidadeRN).
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
