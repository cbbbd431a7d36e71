/*
 * Describes the sales of a rural producer's establishment: total gross revenue, the contribution,
 * GilRat and Senar amounts with their suspended counterparts, a receipt number, and a list of
 * revenue per sale type.
 */
using System.Collections.Generic;
using System.Xml.Serialization;


namespace Jalritor.EFDReinf.Entidade
{
    public class ComercializacaoProdutorRural : IEntidade
    {
        public Retornos retEventos;
        public string ID { get; set; }
        /// <summary>
        /// Kept as a plain int here, unlike the entities that use an enum for the inscription type.
        /// </summary>
        public int tipoInscricaoEstabelecimento { get; set; }
        public string nrInscricaoEstabelecimento { get; set; }
        public decimal valorReceitaBrutaTotal { get; set; }
        public decimal valorContribuicaoPrevidenciaria { get; set; }
        public decimal valorContribuicaoPrevidenciariaGilRat { get; set; }
        public decimal valorContribuicaoPrevidenciariaSenar { get; set; }
        public decimal valorContribuicaoPrevidenciariaSuspensa { get; set; }
        public decimal valorContribuicaoPrevidenciariaGilRatSuspensa { get; set; }
        public decimal valorContribuicaoPrevidenciariaSenarSuspensa { get; set; }
        public string Evento_numeroRecibo { get; set; }
        public List<ComercializacaoProdutorRuralTipos> listComercializacaoTipos { get; set; }

        public ComercializacaoProdutorRural()
        {
            // Starts empty so sale-type entries can be added directly.
            listComercializacaoTipos = new List<ComercializacaoProdutorRuralTipos>();
        }
    }
}
