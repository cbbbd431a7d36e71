using System.ComponentModel;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    /// <summary>
    /// Kind of value a category attribute takes.
    /// </summary>
    public enum TipoAtributo
    {
        [Description("Texto")]
        Texto = 0,
        [Description("Texto com unidade")]
        Texto_Unidade = 1,
        [Description("Sim/Não")]
        Booleano = 2,
        [Description("Lista")]
        Lista = 3
    }
}
