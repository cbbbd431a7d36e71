/*
 * Flat view model for one impurity discount, carrying its stored fields plus display texts for its
 * impurity type and culture type.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.DescontoImpureza.Entidades
{ 
    public sealed class MV_DescontoImpureza
    {
        public int Cod { get; set; }
        
        public string Descricao { get; set; }

        public Enumerados.TipoImpureza TipoImpureza { get; set; }

        public int CodCulturasTipos { get; set; }

        /// <summary>
        /// ConsultarDescontosImpurezas fills this with "Tipo Impureza" or "Ardido".
        /// </summary>
        public string DescricaoTipoImpureza { get; set; }

        public string DescricaoCulturasTipos { get; set; }

    }

}
