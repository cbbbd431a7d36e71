// Members of TAB_UsuariosPermissoes that the combo box fillers (RegrasDeNegocio/Componentes) read, written from those
// users; the map leaves them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_UsuariosPermissoes
    {
        public bool? MostraCusto { get; set; }
        public bool? BloquearAcessoCadastroFornecedores { get; set; }
    }
}
