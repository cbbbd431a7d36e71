/*
 * Domain entity carrying a pesticide product's classification fields (UN number, toxicological
 * class, risk class, subclass, packaging group) plus its ProdutosIntegracoes list.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais.Entidades;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Entidades
{
    public class ProdutoAgrotoxico
    {
        public int Cod { get; set; }
        public string NumeroONU { get; set; }
        public string ClassificacaoToxicologica { get; set; }
        public string ClasseRisco { get; set; }
        public string SubClasse { get; set; }
        public string GrupoEmbalagens { get; set; }
        public string Complemento { get; set; }
        public string DescricaoOnu { get; set; }
        /// <summary>
        /// Nullable, so an unset packaging limit stays distinct from a limit of zero.
        /// </summary>
        public int? QuantidadeEmbalagensLimitada { get; set; }

        /// <summary>
        /// Códigos de cadastro do estado
        /// </summary>
        public List<ProdutosIntegracoes> ProdutosIntegracoes { get; set; }
    }
}
