// Members of TAB_Notas that the reports (Relatorios/) read, written from those users; the map leaves them
// to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        /// <summary>Time the note was issued, as text.</summary>
        public string HoraEmissao { get; set; }
        /// <summary>Other expenses of the note, added to its net value on the delivery order.</summary>
        public decimal? ValorDespesas { get; set; }
    }
}
