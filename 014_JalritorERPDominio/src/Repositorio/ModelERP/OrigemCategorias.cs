/*
 * Chooses whether categories come from the product groups (1) or are registered separately (2).
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum OrigemCategorias
    {
        [Description("Utilizar o Grupo de Produtos")]
        UtilizarGrupoProdutos = 1,
        [Description("Cadastrar Categorias")]
        CadastrarCategorias = 2
    }
}
