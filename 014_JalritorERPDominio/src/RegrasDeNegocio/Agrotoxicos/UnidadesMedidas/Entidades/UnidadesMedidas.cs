/*
 * Carries a measurement unit between the database model and the screens: its type, description, a
 * display text derived from the type, and the integration codes attached to it.
 */
using Evvavex.Util;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.UnidadesMedidas.Entidades
{
    public class UnidadesMedidas
    {
        public int Cod { get; set; }

        public Enumerados.TipoUnidadesMedidas TipoUnidade { get; set; }

        public string TipoUnidadeDescricao { get => EnumHelper.RetornaDescricaoDoEnumerado(TipoUnidade, true); }

        public string Descricao { get; set; }

        public List<UnidadesMedidasIntegracoes> UnidadesMedidasIntegracoes { get; set; }

        public UnidadesMedidas()
        {
            // Starting empty lets GravarUnidadeMedida read Count without a null check.
            UnidadesMedidasIntegracoes = new List<UnidadesMedidasIntegracoes>();
        }
    }
}
