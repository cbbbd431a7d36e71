using System;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST
{
    /// <summary>
    /// Filter of the ICMS-ST refund statement: the company, the period of the notes' issue dates
    /// and whether the purchases (entries) or the sales (exits) that carry the refund are listed.
    /// </summary>
    public class FiltrosDemonstrativoRessarcimentoIcmsST
    {
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public TipoMovimento TipoMovimento { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
