/*
 * Carries one scale's key, owning criterion code, description, weight and active flag into
 * GravarEscalas.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Entrada.Escalas.Entidades
{
    public class MV_Escala
    {
        public int Cod{ get; set; }
		public int CodAtividadesGruposMatrizCriterios{ get; set; }
		public string Descricao{ get; set; }
		public int Peso{ get; set; }
		public bool Ativo{ get; set; }
	}
}
