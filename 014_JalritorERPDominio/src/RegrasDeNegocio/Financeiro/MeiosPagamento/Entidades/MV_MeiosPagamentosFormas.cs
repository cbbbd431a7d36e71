/*
 * View model for one link between a payment method and a payment form, which may also name a user.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades
{
    public class MV_MeiosPagamentosFormas
    {
        /// <summary>
        /// Set by GravarMeiosPagamento so a link can reference a method that has no key yet.
        /// </summary>
        internal TAB_MeiosPagamentos TAB_MeiosPagamentos { get; set; }
        public int Cod { get; set; }
        public int? CodMeiosPagamentos { get; set; }
        public int CodFormasPagamentos { get; set; }
        public string Descricao { get; set; }
        public int? CodUsuarios { get; set; }
    }
}
