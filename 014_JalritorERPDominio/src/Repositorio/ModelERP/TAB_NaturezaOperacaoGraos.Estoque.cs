// Members of TAB_NaturezaOperacaoGraos that the grain billing's day quote (ConsultarCotacoes) reads, flags
// kept as numbers like the others of the table; the map leaves them to EF's conventions (a column of the
// same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_NaturezaOperacaoGraos
    {
        public int? Compra { get; set; }
        public int? CompraFixacao { get; set; }
    }
}
