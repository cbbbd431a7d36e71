// Members of TAB_ConfiguradorGeral that the stock and purchase reports read, written from those users;
// the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_ConfiguradorGeral
    {
        public byte? AnalizarPorEmpresaAuxiliarCompras { get; set; }
        public byte? MostrarQuantidadeEmbalagemAuxiliarCompras { get; set; }
    }
}
