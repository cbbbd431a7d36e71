namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes.Entidades
{
    using System;

    /// <summary>
    /// A note on a pre-sale, copied as it is onto TAB_PreVendaInteracoes by GravarInteracao.
    /// </summary>
    public class MV_PreVendaInteracoes
    {
        public int? CodUsuarios { get; set; }
        public int? CodPreVenda { get; set; }
        public DateTime? Data { get; set; }
        public int? Status { get; set; }
        public string Texto { get; set; }
    }
}
