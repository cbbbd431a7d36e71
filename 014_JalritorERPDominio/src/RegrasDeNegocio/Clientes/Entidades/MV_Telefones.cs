using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.Entidades
{
    /// <summary>
    /// A customer's phone as GravarTelefone takes it. Editar updates the phone Cod; otherwise a
    /// new one is written.
    /// </summary>
    public class MV_Telefones
    {
        public bool Editar { get; set; }
        public int Cod { get; set; }
        public int CodCliente { get; set; }
        public int CodTelefonesTipos { get; set; }
        public string Telefone { get; set; }
        /// <summary>
        /// A label of the number (whose phone it is).
        /// </summary>
        public string DescricaoTelefone { get; set; }
        public bool EnviarSMS { get; set; }
        /// <summary>
        /// When set (a customer not saved yet), the phone is linked to it instead of CodCliente.
        /// </summary>
        public TAB_Clientes TAB_Clientes { get; set; }
    }
}
