using System.ComponentModel;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes
{
    /// <summary>
    /// Tipos de Categorias de Sementes
    /// </summary>
    public enum TiposCategoriasSementes
    {
        /// <summary>
        /// Categoria Genética
        /// </summary>
        [Description("Genética")]
        Genetica = 1,
        /// <summary>
        /// Categoria Básica
        /// </summary>
        [Description("Básica")]
        Basica = 2,
        /// <summary>
        /// Categoria C1
        /// </summary>
        [Description("C1")]
        C1 = 3,
        /// <summary>
        /// Categoria C2
        /// </summary>
        [Description("C2")]
        C2 = 4,
        /// <summary>
        /// Categoria S1
        /// </summary>
        [Description("S1")]
        S1 = 5,
        /// <summary>
        /// Categoria S2
        /// </summary>
        [Description("S2")]
        S2 = 6
    }
}
