// Members of TAB_ProdutosICMS that the product importer (RegrasDeNegocio/ImportadorDados/Produtos) and the PAF files API
// read and write; the map leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ProdutosICMS : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The state or region code of the row (the importer writes one row each for "I", "R1" and "R2").
        /// </summary>
        public string UF { get; set; }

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
