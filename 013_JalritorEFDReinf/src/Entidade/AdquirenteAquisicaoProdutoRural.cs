/*
 * Groups acquisitions from rural producers under one acquiring establishment, which is identified
 * by inscription type and number, together with the company code.
 */
using Jalritor.EFDReinf.UtilReinf;
using System.Collections.Generic;

namespace Jalritor.EFDReinf.Entidade
{
    public class AdquirenteAquisicaoProdutoRural
    {
        public AdquirenteAquisicaoProdutoRural()
        {
            // The list starts empty, so callers can add acquisitions straight away without a null
            // check.
            ListaAquisicaoProdutorRural = new List<AquisicaoProdutorRural>();
        }
        public TipoInscricaoAdquirente Adquirente_tipoInscricaoEstabelecimento { get; set; }
        public string Adquirente_nrInscricaoEstabelecimento { get; set; }
        public List<AquisicaoProdutorRural> ListaAquisicaoProdutorRural { get; set; }
        public int CodEmpresas { get; set; }
    }
}
