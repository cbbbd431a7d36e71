/*
 * Holds a title as a flat record of its number, amount, balance, dates and integration-side code
 * and customer, plus the last integration error and time.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades
{
    public class MV_Titulos
    {
        public int Cod { get; set; }
        public string Numero { get; set; }
        public decimal Valor { get; set; }
        public decimal Saldo { get; set; }
        public DateTime? DataEmissao { get; set; }
        /// <summary>
        /// Issue and scheduled dates are nullable, while both integration timestamps always hold a
        /// value.
        /// </summary>
        public DateTime? DataProgramacao { get; set; }
        public string CodigoTituloIntegracao { get; set; }
        public string Cliente { get; set; }
        public string ErroIntegracao { get; set; }
        public DateTime DataIntegracao { get; set; }
        public DateTime DataUltimaAlteracao { get; set; }
    }
}
