/*
 * Input for recording a priority change on an activity, with its user and an optional reason.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Prioridades.AlteracaoPrioridades.Entidades
{
    public class MV_AlteracaoPrioridade
    {
        public int CodAtividades { get; set; }
        public int CodAtividadesPrioridades { get; set; }
        public int CodUsuarios { get; set; }
        public string Motivo { get; set; }
    }
}
