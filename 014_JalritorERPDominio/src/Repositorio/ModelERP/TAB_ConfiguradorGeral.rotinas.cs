// Member of TAB_ConfiguradorGeral that the note notice mail (EmailNota) reads: 1 sends the carrier
// a copy of the note's files; the map leaves the column to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public int? EnviarEmailNfTransportador { get; set; }
    }
}
