/*
 * Vehicle body type, Basculante or Graneleiro, numbered 1 and 2.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoVeiculo
    {
        [Description("Basculante")]
        Basculante = 1,
        [Description("Graneleiro")]
        Graneleiro = 2
    }
}
