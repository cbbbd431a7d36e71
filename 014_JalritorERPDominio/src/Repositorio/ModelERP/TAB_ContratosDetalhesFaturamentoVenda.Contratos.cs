// The validation the contract rules (RegrasDeNegocio/Contratos) call on TAB_ContratosDetalhesFaturamentoVenda
// before they save or delete a billing detail.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ContratosDetalhesFaturamentoVenda : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
