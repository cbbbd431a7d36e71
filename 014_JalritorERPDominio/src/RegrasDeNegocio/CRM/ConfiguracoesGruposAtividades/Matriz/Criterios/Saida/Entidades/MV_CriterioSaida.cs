/*
 * Carries an output criterion: its key, owning matrix, priority code, the Peso range from
 * ValorInicialFaixaPeso to ValorFinalFaixaPeso, and a priority text.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesGruposAtividades.Matriz.Criterios.Saida.Entidades
{
    public class MV_CriterioSaida
    {
        public int Cod { get; set; }
        public int CodAtividadesGruposMatriz { get; set; }

        public int CodAtividadesPrioridades { get; set; }
        public int ValorInicialFaixaPeso { get; set; }
        public int ValorFinalFaixaPeso { get; set; }
        public string Prioridade { get; set; }
    }
}
