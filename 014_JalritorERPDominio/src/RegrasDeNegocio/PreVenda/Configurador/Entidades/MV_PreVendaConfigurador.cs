using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Configurador.Entidades
{
    /// <summary>
    /// The price tables a pre-sale may use (code and description, in the order they are offered)
    /// and the company's minimum-price and automatic-inclusion tables.
    /// </summary>
    public class MV_PreVendaConfigurador
    {
        public MV_PreVendaConfigurador()
        {
            CodTabelasPrecosTipos = new Dictionary<int, string>();
        }

        public Dictionary<int, string> CodTabelasPrecosTipos { get; set; }
        public int CodTabelaPrecoMinimo { get; set; }
        public int CodTabelaPrecoInclusaoAutomaticaProdutos { get; set; }
    }
}
