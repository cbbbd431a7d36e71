// Members of TAB_ECommerceUsuariosTeste that the e-commerce rules (RegrasDeNegocio/ECommerce) read and write; the map leaves
// them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ECommerceUsuariosTeste : EntidadeRN, IEntidade
    {
        public string Usuario { get; set; }
        public string Senha { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
