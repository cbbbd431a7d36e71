using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas
{
    /// <summary>
    /// What a sales panel shows: its lines, the titles of its period columns and the revenue the
    /// shares are worked out from. The lists start empty.
    /// </summary>
    public class MV_PainelVendas
    {
        public MV_PainelVendas()
        {
            DadosPainel = new List<MV_DadosPainel>();
            CabecalhoTextos = new List<string>();
        }

        public List<MV_DadosPainel> DadosPainel { get; set; }
        public List<string> CabecalhoTextos { get; set; }
        public decimal FaturamentoTotal { get; set; }
    }
}
