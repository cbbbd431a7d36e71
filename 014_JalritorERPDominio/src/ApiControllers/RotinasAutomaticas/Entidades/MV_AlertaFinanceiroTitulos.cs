/*
 * Describes a financial-alert configuration, the title codes it covers and an optional flag on
 * recording collection history per title.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades
{
    public class MV_AlertaFinanceiroTitulos
    {
        #region Construtor
        public MV_AlertaFinanceiroTitulos()
        {
            // Starts empty, so callers can add codes without a null check.
            CodFinanceiroTitulos = new List<int>();
        }
        #endregion
        #region Propriedades
        public string DescricaoConfiguracaoAlertaFinanceiro { get; set; }
        public List<int> CodFinanceiroTitulos { get; set; }
        public bool? GravarHistoricoCobrancaTitulo { get; set; }
        #endregion
    }
}
