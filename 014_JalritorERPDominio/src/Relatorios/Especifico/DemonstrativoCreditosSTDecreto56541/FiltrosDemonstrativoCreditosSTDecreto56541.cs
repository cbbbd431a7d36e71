using System;
using System.Collections.Generic;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Especifico.DemonstrativoCreditosSTDecreto56541
{
    /// <summary>
    /// Filters of the ST credits statement: the company, the stock date and the NCM or CEST
    /// prefixes of the products; GerarLayoutPadrao and GerarLayoutECac set the layout.
    /// </summary>
    public class FiltrosDemonstrativoCreditosSTDecreto56541
    {
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public DateTime Data { get; set; }
        public List<string> NCMs { get; set; }
        public List<string> CESTs { get; set; }
        public Enumerados.LayoutDemonstrativoCreditosSTDecreto56541 Layout { get; set; }
        public ModoImpressao ModoImpressao { get; set; }

        public FiltrosDemonstrativoCreditosSTDecreto56541()
        {
            NCMs = new List<string>();
            CESTs = new List<string>();
            ModoImpressao = ModoImpressao.PDF;
        }
    }
}
