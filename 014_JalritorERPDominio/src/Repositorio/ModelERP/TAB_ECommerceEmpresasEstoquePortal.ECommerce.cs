// Members of TAB_ECommerceEmpresasEstoquePortal that the e-commerce rules (RegrasDeNegocio/ECommerce) read and write; the map leaves
// them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ECommerceEmpresasEstoquePortal : EntidadeRN, IEntidade
    {
        public bool IntegrarEstoque { get; set; }
        public bool IntegrarPedidos { get; set; }
        public bool IntegrarFinanceiro { get; set; }
        public bool IntegrarSaldoGraos { get; set; }
        public bool IntegrarInformeRendimentos { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
