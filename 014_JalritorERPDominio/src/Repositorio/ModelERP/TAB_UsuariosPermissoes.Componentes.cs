// Members of TAB_UsuariosPermissoes that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_UsuariosPermissoes
    {
        public bool? MostraCusto { get; set; }
        public bool? BloquearAcessoCadastroFornecedores { get; set; }
    }
}
