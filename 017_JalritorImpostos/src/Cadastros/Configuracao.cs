using System.Collections.Generic;

namespace Jalritor.Impostos.Cadastros
{
    public class Configuracao
    {

        public Configuracao()
        {
            NCMsFundoReformaRS = new List<string>();
        }

        /// <summary>
        /// Settings that apply to a whole sale.
        /// </summary>
        public bool SolicitarCFOPProduto { get; set; }

        /// <summary>
        /// When this is true, DIFAL is meant to be limited to customers that are not ICMS
        /// contributors.
        /// </summary>
        public bool CalcularDIFALApenasClientesNaoContribuintesICMS { get; set; }

        /// <summary>
        /// Ajusta base de cálculo do icms-st para consumidor final não contribuinte, 
        /// após seu cálculo com base no parametro "Redução do Valor da Base de cálculo do ICMS ST no cálculo de DIFAL para Consumidor Final Contribuinte"
        /// Regra implementada para o estado de Santa Catarina 06/08/2018
        /// </summary>
        public bool TipoReducaoBaseCalculoST { get; set; }

        public ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual ReducaoBaseCalculoICMSSTConsumidorFinalContribuinteICMSInterestadual { get; set; }
        
        /// <summary>
        /// An NCM listed here makes the item subject to the RS reform fund. Starts empty, never
        /// null.
        /// </summary>
        public List<string> NCMsFundoReformaRS { get; set; }
    }
}
