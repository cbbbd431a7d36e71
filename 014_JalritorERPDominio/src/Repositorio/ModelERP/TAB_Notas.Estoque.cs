// Members of TAB_Notas that the stock movements report (Relatorios/Estoques/Movimentacoes) reads and
// filters by; the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Notas
    {
        public System.DateTime? DataCriacao { get; set; }
        public string MensagemNota { get; set; }
        public string Especie { get; set; }
        public int? Safra { get; set; }
        public int? CodVendedorAuxiliar { get; set; }
        public int? CodClientesInscricoes { get; set; }
    }
}
