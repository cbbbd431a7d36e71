/*
 * One looked-up system record. ConsultarDespesas tells the records apart by their boolean kind
 * flags, because Cod alone can repeat across tables.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoVExpenses.Entidades
{
    public class MV_DadosSistema
    {
        public int Cod { get; set; }
        /// <summary>
        /// Filled only by the raw SQL lookups, from the Numero column.
        /// </summary>
        public string Numero { get; set; }
        public string Descricao { get; set; }
        public bool Funcionario { get; set; }
        public bool PlanoContas { get; set; }
        public bool CentroCustos { get; set; }
        public bool PossuiLancamentoTitulos { get; set; } 
        public bool PossuiLancamentoBancosCaixa { get; set; } 
    }
}
