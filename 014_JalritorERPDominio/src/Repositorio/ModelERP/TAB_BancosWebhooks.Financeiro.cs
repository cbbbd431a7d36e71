// Members of TAB_BancosWebhooks that the financial rules (titles, bank remittances and returns, card
// reconciliation, bank webhooks) read and write; the map leaves them to EF's conventions (a column of
// the same name). Validar runs the rules' validation of the base class.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_BancosWebhooks : EntidadeRN
    {
        public bool Ativo { get; set; }
        public int CodTokenAPI { get; set; }
        public string HorarioLimitePix { get; set; }
        public decimal TempoDuracaoQRCodePixPedidosPreVenda { get; set; }
        public string UrlWebhook { get; set; }

        /// <summary>
        /// Runs the entity's validation for the operation before the caller saves it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
