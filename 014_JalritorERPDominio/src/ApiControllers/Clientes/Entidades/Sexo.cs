/*
 * The default value 0 is Masculino, so an unset Sexo field reads as Masculino, not Não_Informado.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.ApiControllers.Clientes.Entidades
{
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
