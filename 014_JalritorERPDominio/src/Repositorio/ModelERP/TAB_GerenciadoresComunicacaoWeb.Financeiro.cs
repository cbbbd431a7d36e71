// Members of TAB_GerenciadoresComunicacaoWeb (the web communication manager a user works through)
// that the card terminal (TEF) flow reads to build its settings (TransacaoTEFParametrosControle:
// the manager's token, the TEF folder on its machine, the TEF kind, the sub-acquirer data and the
// receipt printer); the map leaves them to EF's conventions (a column of the same name).
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GerenciadoresComunicacaoWeb
    {
        public string Token { get; set; }
        public string DiretorioTEF { get; set; }
        public int? TipoTEF { get; set; }
        public string InformacoesSubAdquirenciaTEF { get; set; }
        public string NomeImpressoraCupom { get; set; }
    }
}
