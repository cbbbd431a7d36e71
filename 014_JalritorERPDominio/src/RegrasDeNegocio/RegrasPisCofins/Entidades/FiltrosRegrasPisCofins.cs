/*
 * Groups the criteria used to select PIS/COFINS rules by company, nature, client, person type,
 * regime, activity, product, NCM, CFOP and status.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades
{
    public class FiltrosRegrasPisCofins
    {
        public FiltrosRegrasPisCofins()
        {
            CodNaturezas = new List<int>();
        }

        public int CodEmpresas { get; set; }
        public List<int> CodNaturezas { get; set; }
        public int CodClientes { get; set; }
        public int CodTipoPessoa { get; set; }
        public int CodRegime { get; set; }
        public int CodClientesAtividadeFiscal { get; set; }
        public int CodProdutos { get; set; }
        /// <summary>
        /// Unlike CodNaturezas, which the constructor sets to an empty list, NCM stays null until
        /// assigned.
        /// </summary>
        public List<string> NCM { get; set; }
        public string CFOP { get; set; }
        public string Situacao { get; set; }

    }
}
