/*
 * Bundles the inputs of one TEF call: the transaction type, its content string, the TEF type, the
 * company CNPJ and the subacquirer information. The constructor copies each argument unchanged and
 * unchecked into its property, and every property stays settable afterwards.
 */
using static Jalritor.TEF.Enumerados;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TEF.Entidades
{
    class ParametrosTransacaoTEF
    {
        public ParametrosTransacaoTEF(TipoTransacao tipoTransacao, string conteudo, TipoTEF tipoTEF,string cNPJEmpresa, string informacoesSubAdquirenciaTEF)
        {
            this.TipoTransacao = tipoTransacao;
            this.Conteudo = conteudo;
            this.TipoTEF = tipoTEF;
            this.CNPJEmpresa = cNPJEmpresa;
            this.InformacoesSubAdquirenciaTEF = informacoesSubAdquirenciaTEF;
        }

        public TipoTransacao TipoTransacao { get; set; }
        public string Conteudo { get; set; }
        public TipoTEF TipoTEF { get; set; }
        public string CNPJEmpresa { get; set; }
        public string InformacoesSubAdquirenciaTEF { get; set; }
    }
}
