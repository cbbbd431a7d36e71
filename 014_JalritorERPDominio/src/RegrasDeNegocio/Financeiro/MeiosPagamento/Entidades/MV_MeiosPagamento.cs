/*
 * View model for one payment method. Edit makes GravarMeiosPagamento update the existing row
 * instead of inserting a new one.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.MeiosPagamento.Entidades
{
    public class MV_MeiosPagamento
    {
        public int Cod { get; set; }
        public bool Ativo { get; set; }
        public string Descricao { get; set; }
        public string Abreviatura { get; set; }

        public bool Edit { get; set; }

        public List<MV_MeiosPagamentosFormas> MeioFormasPagamentos { get; set; }
    }
}
