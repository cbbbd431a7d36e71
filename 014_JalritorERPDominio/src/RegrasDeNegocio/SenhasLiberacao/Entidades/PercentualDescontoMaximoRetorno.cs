/*
 * Result of a discount check: an error message plus the list of products whose discount went over
 * the limit.
 */
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.SenhasLiberacao.Entidades
{
    public class PercentualDescontoMaximoRetorno
    {
        public PercentualDescontoMaximoRetorno()
        {
            ProdutosLiberacao = new List
                <ProdutoLiberacao>();
            MensagemErro = string.Empty;
        }

        /// <summary>
        /// True while MensagemErro is null, empty or whitespace, so a freshly constructed result
        /// counts as valid.
        /// </summary>
        public bool Valido => string.IsNullOrWhiteSpace(MensagemErro);
        public string MensagemErro { get; set; }

        public List<ProdutoLiberacao> ProdutosLiberacao { get; set; }
    }
}
