// Members of TAB_ProdutosPrecos that the product importer (RegrasDeNegocio/ImportadorDados/Produtos) reads and writes;
// the map leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosPrecos : EntidadeRN, IEntidade
    {
        public DateTime? DataUltimaAlteracao { get; set; }

        /// <summary>
        /// Runs the validation of the given kind through the rule base (EntidadeRN). The importer passes a third
        /// flag; no rule of this entity's own that reads it is known.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool validarCadastro = true)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
