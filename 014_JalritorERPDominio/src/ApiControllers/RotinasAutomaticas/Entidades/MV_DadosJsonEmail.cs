/*
 * Holds one e-mail's data: subject, recipient, body, company code, configuration origin,
 * attachments, client name, sent flag and its financial alert. The constructor creates the
 * attachment list and the alert object, so neither starts null.
 */
using Jalritor.Util.UI.Email;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.RotinasAutomaticas.Entidades
{
    public class MV_DadosJsonEmail
    {
        #region Construtor
        public MV_DadosJsonEmail()
        {
            Anexos = new List<AnexoEmail>();
            AlertaFinanceiroTitulos = new MV_AlertaFinanceiroTitulos();
        }
        #endregion

        #region Propriedades
        public string AssuntoEmail { get; set; }
        public string EmailDestinatario { get; set; }
        public string TextoEmail { get; set; }
        public int CodEmpresas { get; set; }
        public RegrasDeNegocio.Email.Email.OrigemConfiguracao Origem { get; set; }
        /// <summary>
        /// Defaults to false until set.
        /// </summary>
        public bool Enviado { get; set; }
        public List<AnexoEmail> Anexos { get; set; }
        public string DescricaoCliente { get; set; }
        public MV_AlertaFinanceiroTitulos AlertaFinanceiroTitulos { get; set; }
        #endregion


    }
}
