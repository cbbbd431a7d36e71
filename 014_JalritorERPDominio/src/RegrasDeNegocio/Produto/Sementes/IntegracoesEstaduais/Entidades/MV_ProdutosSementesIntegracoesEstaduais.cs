/*
 * View model for one state integration entry of a seed product, with Display names used as field
 * labels. ConsultarProdutosSementesIntegracoesEstaduais fills it and
 * GravarProdutosSementesIntegracoesEstaduais copies it into a new row.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.ComponentModel.DataAnnotations;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Sementes.IntegracoesEstaduais.Entidades
{
    public partial class MV_ProdutosSementesIntegracoesEstaduais
    {
        [Display(Name = "Código")]
        public int Cod { get; set; }
        
        [Display(Name = "Cod. Produto")]
        public int CodProdutos { get; set; }

        [Display(Name = "Tipo Integração")]
        public TipoIntegracao TipoIntegracaoEstadual { get; set; }

        [Display(Name = "Código Integração")]
        public int CodIntegracaoEstadual { get; set; }

        [Display(Name = "Código Integração")]
        public string DescricaoIntegracaoEstadual { get; set; }

        /// <summary>
        /// Neither CarregarDados nor Gravar touches this field or Descricao.
        /// </summary>
        [Display(Name = "Cod. Produto Fornecedor")]
        public string CodProdutoFornecedor { get; set; }

        /// <summary>
        /// Starts at 1, so a model whose volume is never set records a package volume of one.
        /// </summary>
        [Display(Name = "Volume Embalagem")]
        public int QuantidadeVolumeEmbalagem { get; set; } = 1;

        [Display(Name = "Descrição")]
        [Evvavex.Util.ReadOnly]
        public string Descricao { get; set; }
            
    }
}
