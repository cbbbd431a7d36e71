// Members of TAB_FuncionariosProdutosGrupos that the mobile API (the product groups a salesperson sells) read; the map leaves them to
// EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_FuncionariosProdutosGrupos
    {
        public int? CodFuncionarios { get; set; }
        public int? CodProdutosGrupos { get; set; }
    }
}
