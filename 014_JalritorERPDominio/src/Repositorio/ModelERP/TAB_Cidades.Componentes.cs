// TAB_Cidades is listed by the combo box fillers (RegrasDeNegocio/Componentes) through 029's
// RadComboBoxHelper<T>, which takes entities (IEntidade).
using System;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Cidades : IEntidade
    {
    }
}
