/*
 * Records a person's sex as male (0, the default), female (1), or not informed (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum Sexo
    {
        [Description("Masculino")]
        Masculino = 0,
        [Description("Feminino")]
        Feminino = 1,
        [Description("Não Informado")]
        Não_Informado = 2,
    }
}
