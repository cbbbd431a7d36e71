/*
 * Holds FCP and DIFAL amounts for one state and operation type, with the DIFAL split into
 * destination and sender shares.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades
{
    public class ValoresFundoCombatePobrezaDiferencialAliquota
    {
        /// <summary>
        /// Operation type from Enumerados.Operacao that these amounts belong to.
        /// </summary>
        public Enumerados.Operacao Operacao { get; set; }

        public string Estado { get; set; }
        public decimal ValorFundoCombatePobreza { get; set; }
        public decimal ValorDiferencialAliquotaDestino { get; set; }
        public decimal ValorDiferencialAliquotaRemetente { get; set; }

    }
}
