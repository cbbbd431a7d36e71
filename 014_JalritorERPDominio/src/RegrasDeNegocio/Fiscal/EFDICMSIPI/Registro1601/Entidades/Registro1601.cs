/*
 * Input model for GravarRegistro1601: Edit chooses between updating the row with key Cod and
 * inserting a new one, and the remaining fields are copied onto the stored entity.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Registro1601.Entidades
{
    public class Registro1601
    {
        public bool Edit { get; set; }
        public int Cod { get; set; }
        public int AnoMes { get; set; }

        public int CodEmpresas { get; set; }
        public int CodClientesPagamento { get; set; }
        public int? CodClientesIntermediador { get; set; }
        public decimal? ValorBrutoVendas { get; set; }
        public decimal? ValorBrutoPrestacaoServico { get; set; }
        public decimal? ValorTotalOutros { get; set; }
    }
}
