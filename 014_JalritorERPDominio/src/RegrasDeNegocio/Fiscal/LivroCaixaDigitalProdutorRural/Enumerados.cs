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

        /// <summary>
        /// The document behind a movement of the book (record Q100, TIPO_DOC); the value is the
        /// code the titles and the statement settings keep in TipoDocumentoLivroCaixaDigitalProdutorRural.
        /// </summary>
        public enum TipoDocumento
        {
            [Description("Nota fiscal")]
            NotaFiscal = 1,

            [Description("Fatura")]
            Fatura = 2,

            [Description("Recibo")]
            Recibo = 3,

            [Description("Contrato")]
            Contrato = 4,

            [Description("Folha de pagamento")]
            FolhaPagamento = 5,

            [Description("Outros")]
            Outros = 6
        }
    }
}
