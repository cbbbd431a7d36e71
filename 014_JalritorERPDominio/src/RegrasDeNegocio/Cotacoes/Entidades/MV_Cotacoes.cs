// A currency quote as the quotes screen lists it (ConsultarCotacoes).
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cotacoes
{
    public class MV_Cotacoes
    {
        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public string Empresa { get; set; }
        public int? CodMoedas { get; set; }
        public string Moeda { get; set; }
        public decimal? Valor { get; set; }
        public DateTime? Data { get; set; }
        public bool Editar { get; set; }
    }
}
