using System.Collections.Generic;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacaoAgrotoxicosEquipamentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.TiposAplicacao.Entidades
{
    public class TiposAplicacao
    {
        #region Construtores
        /// <summary>
        /// The integration list starts empty so its Count can be read directly. The equipment list
        /// starts null and is checked before use.
        /// </summary>
        public TiposAplicacao()
        {
            TiposAplicacaoIntegracoes = new List<TiposAplicacaoIntegracoes>();
        }
        #endregion
        /// <summary>
        /// GravarTipoAplicacao uses this flag to choose update over insert, and Cod alone does not
        /// decide it.
        /// </summary>
        public bool Edit { get; set; }

        /// <summary>
        /// Propriedade que obtém ou define o codigo de um tipo de aplicação.
        /// </summary>
        public int Cod { get; set; }

        /// <summary>
        /// Descrição do tipo de aplicação.
        /// </summary>
        public string Descricao { get; set; }
        public int CodTipoAplicacaoIntegracaoReceituarioPortal { get; set; }
        public List<TiposAplicacaoIntegracoes> TiposAplicacaoIntegracoes { get; set; }
        public List<MV_TiposAplicacaoAgrotoxicosEquipamentos> TiposAplicacaoAgrotoxicosEquipamentos { get; set; }
    }
}
