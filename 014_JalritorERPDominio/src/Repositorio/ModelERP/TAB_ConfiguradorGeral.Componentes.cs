// Members of TAB_ConfiguradorGeral that the combo box fillers (RegrasDeNegocio/Componentes) read; the map leaves
// them to EF's conventions (a column of the same name).
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public byte? MostrarDescricaoInscricaoClientes { get; set; }
        public byte? MostrarSomenteClientesVendedor { get; set; }
        public byte? MostrarCidadeCPFCNPJListaSelecaoClientes { get; set; }
    }
}
