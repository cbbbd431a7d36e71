/*
 * Model of one link between an application type and an equipment, with the equipment's description
 * included for display.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos.Entidades
{
    public class MV_TiposAplicacaoAgrotoxicosEquipamentos
    {
        public int Cod { get; set; }
        public int CodEquipamentos { get; set; }
        public int CodTiposAplicacaoAgrotoxicos { get; set; }

        public string DescricaoEquipamento { get; set; }

        /// <summary>
        /// Assembly-internal reference to the type entity. When it is set, Gravar links the new
        /// relation through this object instead of CodTiposAplicacaoAgrotoxicos.
        /// </summary>
        internal agrotoxico_TAB_TiposAplicacaoAgrotoxicos TAB_TiposAplicacaoAgrotoxicos { get; set; }
    }
}
