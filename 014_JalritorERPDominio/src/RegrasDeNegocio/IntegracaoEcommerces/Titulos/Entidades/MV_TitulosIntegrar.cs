/*
 * Carries one queried title ready to be sent to an e-commerce platform; IntegrarTitulos copies
 * each property into the platform's Titulo before the call.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Titulos.Entidades
{
    public class MV_TitulosIntegrar
    {
        /// <summary>
        /// Goes into Titulo.CodFinanceiroTitulos, while the next property is the key of the title's
        /// link row for the store.
        /// </summary>
        public int Cod { get ; set ; }
        public int CodFinanceiroTitulosECommerce { get; set; }
        public string Numero { get ; set ; }
        public decimal Valor { get ; set ; }
        public string Observacoes { get; set; }
        public string ArquivoBoletoPDF { get; set; }
        public DateTime? DataPagamento { get; set; }
        public DateTime? DataProgramacao { get; set; }
        public string CodigoTituloIntegracao { get; set; }
        public string CodigoClienteIntegracao { get; set; }        
    }
}
