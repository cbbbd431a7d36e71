/*
 * Holds the liquidation codes per layout, one list for CNAB 240 and one for CNAB 400, both created
 * empty by the constructor.
 */
using System.Collections.Generic;

namespace Jalritor.Boleto.Cobranca.Retorno.Arquivos.Bancos.Entidades
{
    class MV_CodigosLiquidacao
    {
        public MV_CodigosLiquidacao()
        {
            CodigosLiquidacao240 = new List<string>();
            CodigosLiquidacao400 = new List<string>();
        }

        public List<string> CodigosLiquidacao240 { get; set; }
        public List<string> CodigosLiquidacao400 { get; set; }
    }
}
