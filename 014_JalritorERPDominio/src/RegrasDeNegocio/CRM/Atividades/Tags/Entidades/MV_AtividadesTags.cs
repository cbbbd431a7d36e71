/*
 * Carries an activity tag's code, description and colour.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Tags.Entidades
{
    public class MV_AtividadesTags
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string Cor { get; set; }

    }
}
