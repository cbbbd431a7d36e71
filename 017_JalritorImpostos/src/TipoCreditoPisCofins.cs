/*
 * Lists PIS/COFINS credit types, each value equal to the three-digit code in its Description, so
 * casting 208 gives _208. The hundreds digit picks the revenue group: 1xx for taxed domestic
 * revenue, 2xx for untaxed domestic revenue and 3xx for exports. Endings 01 to 06 and 08 name the
 * same kinds in each group, and 99 closes each group as others.
 */
using System.ComponentModel;

namespace Jalritor.Impostos {
    public enum TipoCreditoPisCofins {
        /// <summary>
        /// 0 is the default, so an unset field is NaoInformado_SegueProduto rather than any
        /// numbered code.
        /// </summary>
        [Description("Não Informado (Configuração no Produto) - Ou não informado apenas")]
        NaoInformado_SegueProduto = 0,
        [Description("101-Crédito vinculado à receita tributada no mercado interno – Alíquota Básica")]
        _101 = 101,
        [Description("102-Crédito vinculado à receita tributada no mercado interno – Alíquotas Diferenciadas")]
        _102 = 102,
        [Description("103-Crédito vinculado à receita tributada no mercado interno – Alíquota por Unidade de Produto")]
        _103 = 103,
        [Description("104-Crédito vinculado à receita tributada no mercado interno – Estoque de Abertura")]
        _104 = 104,
        [Description("105-Crédito vinculado à receita tributada no mercado interno – Aquisição Embalagens para revenda")]
        _105 = 105,
        [Description("106-Crédito vinculado à receita tributada no mercado interno – Presumido da Agroindústria")]
        _106 = 106,
        /// <summary>
        /// Ending 07 is absent from every group, so casting 107, 207 or 307 gives an unnamed value
        /// that Enum.IsDefined rejects.
        /// </summary>
        [Description("108-Crédito vinculado à receita tributada no mercado interno – Importação")]
        _108 = 108,
        /// <summary>
        /// Only the taxed domestic group has an Atividade Imobiliária entry; there is no 209 or
        /// 309.
        /// </summary>
        [Description("109-Crédito vinculado à receita tributada no mercado interno – Atividade Imobiliária")]
        _109 = 109,
        [Description("199-Crédito vinculado à receita tributada no mercado interno – Outros")]
        _199 = 199,
        /// <summary>
        /// This group mirrors 101 to 108 with 100 added, so 103 becomes 203 for the same unit-based
        /// rate, and its catch-all is 299.
        /// </summary>
        [Description("201-Crédito vinculado à receita não tributada no mercado interno – Alíquota Básica")]
        _201 = 201,
        [Description("202-Crédito vinculado à receita não tributada no mercado interno – Alíquotas Diferenciadas")]
        _202 = 202,
        [Description("203-Crédito vinculado à receita não tributada no mercado interno – Alíquota por Unidade de Produto")]
        _203 = 203,
        [Description("204-Crédito vinculado à receita não tributada no mercado interno – Estoque de Abertura")]
        _204 = 204,
        [Description("205-Crédito vinculado à receita não tributada no mercado interno – Aquisição Embalagens para revenda")]
        _205 = 205,
        [Description("206-Crédito vinculado à receita não tributada no mercado interno – Presumido da Agroindústria")]
        _206 = 206,
        [Description("208-Crédito vinculado à receita não tributada no mercado interno – Importação")]
        _208 = 208,
        [Description("299-Crédito vinculado à receita não tributada no mercado interno – Outros")]
        _299 = 299,
        /// <summary>
        /// The export group repeats the same endings with 3 in front, from 301 for the basic rate
        /// through 399 for others.
        /// </summary>
        [Description("301-Crédito vinculado à receita de exportação – Alíquota Básica")]
        _301 = 301,
        [Description("302-Crédito vinculado à receita de exportação – Alíquotas Diferenciadas")]
        _302 = 302,
        [Description("303-Crédito vinculado à receita de exportação – Alíquota por Unidade de Produto")]
        _303 = 303,
        [Description("304-Crédito vinculado à receita de exportação – Estoque de Abertura")]
        _304 = 304,
        [Description("305-Crédito vinculado à receita de exportação – Aquisição Embalagens para revenda")]
        _305 = 305,
        [Description("306-Crédito vinculado à receita de exportação – Presumido da Agroindústria")]
        _306 = 306,
        [Description("308-Crédito vinculado à receita de exportação – Importação")]
        _308 = 308,
        [Description("399-Crédito vinculado à receita de exportação – Outros")]
        _399 = 399,
    }
}
