/*
 * Carries one entry criterion's key, owning matrix code, description and active flag between
 * queries and saves.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Entidades
{
    public class MV_CriterioEntrada
    {
        public int Cod { get; set; }
        public int CodAtividadesGruposMatriz { get; set; }

        public string Descricao { get; set; }
        public bool Ativo { get; set; }
    }
}
