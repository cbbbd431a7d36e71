/*
 * Carries one integration code of a measurement unit, with its integration type, the parent's code
 * and a description.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using System.Data.Entity;
using ModelUnidadesMedidas = Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico.agrotoxico_TAB_UnidadesMedidas;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades
{
    public class UnidadesMedidasIntegracoes
    {
        /// <summary>
        /// Set when the parent unit is not saved yet, so GravarUnidadeMedidaIntegracoes links to
        /// the parent object instead of using CodUnidadesMedidas.
        /// </summary>
        internal ModelUnidadesMedidas agrotoxico_TAB_UnidadesMedidas { get; set; }

        public int Cod { get; set; }

        public int CodUnidadesMedidas { get; set; }

        public Enumerados.TipoIntegracao TipoIntegracao { get; set; }

        public string TipoIntegracaoDescricao { get => EnumHelper.RetornaDescricaoDoEnumerado(TipoIntegracao, true); }

        public string CodigoIntegracao { get; set; }

        public string Descricao { get; set; }

    }
}
