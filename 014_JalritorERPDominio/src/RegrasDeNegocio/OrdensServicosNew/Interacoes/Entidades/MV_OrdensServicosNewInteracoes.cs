namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OrdensServicosNew.Interacoes.Entidades
{
    using System;

    /// <summary>
    /// A note on a service order, with the order's status when it was written.
    /// </summary>
    public class MV_OrdensServicosNewInteracoes
    {
        public int? CodUsuarios { get; set; }
        public int? CodOrdensServicosNew { get; set; }
        public int? CodOrdensServicosNewStatus { get; set; }
        /// <summary>When null, the note is dated when it is recorded.</summary>
        public DateTime? Data { get; set; }
        public string Texto { get; set; }
    }
}
