/*
 * One activity priority with its order, color and a SolicitaMotivo flag.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Prioridades.Entidades
{
    public class Prioridade
    {
        public int Cod { get; set; }
        public int Ordem { get; set; }
        public string Descricao { get; set; }
        public bool SolicitaMotivo { get; set; }
        public string Cor { get; set; }
    }
}
