// The pre-sale change CancelarPreVenda applies.
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Entidades
{
    public class MV_PreVenda
    {
        public int Cod { get; set; }
        /// <summary>
        /// "C" for a cancelled pre-sale.
        /// </summary>
        public string Situacao { get; set; }
        public string MotivoCancelamento { get; set; }
        public int CodMotivoCancelamento { get; set; }
        /// <summary>
        /// Text of the note (interaction) recorded on the pre-sale with the cancellation.
        /// </summary>
        public string TextoInteracaoPreVenda { get; set; }
    }
}
