using Jalritor.Util;
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoFiltroBoleto
    {
        [Description("Todos")]
        Todos = 0,
        [Description("Com Boleto")]
        ComBoleto = 1,
        [Description("Sem Boleto")]
        SemBoleto = 2
    }
}
