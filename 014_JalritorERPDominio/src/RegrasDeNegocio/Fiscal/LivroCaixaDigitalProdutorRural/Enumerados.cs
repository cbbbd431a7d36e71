using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.LivroCaixaDigitalProdutorRural
{
    /// <summary>
    /// Enums of the rural producer's digital cash book (LCDPR), referenced as Enumerados.Name.
    /// Each Description attribute holds the display text.
    /// </summary>
    public class Enumerados
    {
        /// <summary>
        /// How a rural property is run (record 0040, TIPO_EXPLORACAO); the value is the code the
        /// book's file carries.
        /// </summary>
        public enum TipoExploracao
        {
            [Description("Exploração individual")]
            ExploracaoIndividual = 1,

            [Description("Condomínio")]
            Condominio = 2,

            [Description("Imóvel arrendado")]
            ImovelArrendado = 3,

            [Description("Parceria")]
            Parceria = 4,

            [Description("Comodato")]
            Comodato = 5,

            [Description("Outros")]
            Outros = 6
        }

        /// <summary>
        /// Who shares a rural property with the producer (record 0045, TIPO_CONTRAPARTE); the
        /// value is the code the book's file carries.
        /// </summary>
        public enum TipoContratante
        {
            [Description("Condômino")]
            Condomino = 1,

            [Description("Arrendador")]
            Arrendador = 2,

            [Description("Parceiro")]
            Parceiro = 3,

            [Description("Comodante")]
            Comodante = 4,

            [Description("Outros")]
            Outros = 5
        }
    }
}
