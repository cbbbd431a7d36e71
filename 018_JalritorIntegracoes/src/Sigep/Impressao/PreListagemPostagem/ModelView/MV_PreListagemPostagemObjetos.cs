/*
 * One row of the pre-listing objects subreport, supplied as data source
 * "MV_PreListagemPostagemObjetos". AvisoRecebimento, MaoPropria, PossuiValorDeclarado and
 * ValorDeclarado are strings, so callers pass display text rather than flags or numbers.
 */
namespace Jalritor.Integracoes.Sigep.Impressao.PreListagemPostagem.ModelView
{
    public class MV_PreListagemPostagemObjetos
    {
        public int Cod { get; set; }
        public string NumeroEtiqueta { get; set; }
        public string DescricaoDestinatario { get; set; }
        public string CEPDestinatario { get; set; }
        public int PesoObjeto { get; set; }
        public string AvisoRecebimento { get; set; }
        public string MaoPropria { get; set; }
        public string PossuiValorDeclarado { get; set; }
        public string ValorDeclarado { get; set; }
        public long NumeroNota { get; set; }
        public string CodigoServico { get; set; }
        public string Descricao { get; set; }
    }
}
