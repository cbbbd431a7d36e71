// Members of TAB_ExpedicaoItens that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ExpedicaoItens : EntidadeRN, IEntidade
    {
        public bool? IntegradaFusion { get; set; }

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
