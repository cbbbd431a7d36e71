// Members of TAB_OrdemCompra that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_OrdemCompra
    {
        public int Status { get; set; }
        public int? CodRequisicoesCompras { get; set; }
        public int? CodFuncionarios { get; set; }
        public int CodEmpresas { get; set; }
        public int? CodUsuarios { get; set; }
        public DateTime? Data { get; set; }
        public int? CodCentrosCusto { get; set; }
        public int? CodSubCentrosCusto { get; set; }
        public DateTime? DataSolicitacaoAprovacao { get; set; }
    }
}
