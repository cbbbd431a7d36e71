// Members of TAB_EcommerceCategorias that the e-commerce rules (RegrasDeNegocio/ECommerce) read and write; the map leaves
// them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_EcommerceCategorias : EntidadeRN, IEntidade
    {
        public int? CodCategoriaPai { get; set; }
        public string Descricao { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
