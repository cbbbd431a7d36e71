// The filter of the currency quotes (ConsultarCotacoes).
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Cotacoes
{
    /// <summary>
    /// A company of 0 is read as "no company" (quotes saved without one).
    /// </summary>
    public class FiltrosCotacoes
    {
        public int? CodEmpresas { get; set; }
        public int CodMoedas { get; set; }
        public DateTime? Data { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public int CodCulturasTiposGrao { get; set; }
        public int CodProdutos { get; set; }
    }
}
