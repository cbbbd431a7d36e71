// The day's quote and maximum bonus of a grain billing (ConsultarCotacoes.RetornaCotacaoDiaControleFaturamento).
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cotacoes
{
    public class MV_CotacaoDiaControleFaturamento
    {
        public bool ControlaMoedaCotacao { get; set; }
        public decimal ValorBonificacao { get; set; }
        public decimal ValorCotacao { get; set; }
        public DateTime? Data { get; set; }
        public int CodMoedas { get; set; }
    }
}
