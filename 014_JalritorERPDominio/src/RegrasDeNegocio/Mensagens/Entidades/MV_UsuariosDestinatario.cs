/*
 * Data-only record pairing a recipient's code and description with an e-mail.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens.Entidades
{
    public class MV_UsuariosDestinatario
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Email { get; set; }
    }
}
