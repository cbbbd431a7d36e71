/*
 * Entity Framework entity holding one row of service-order settings: permission, billing-status
 * and delivery controls, print copies, product prompts, advance-payment document types and
 * promotion switches. It has no navigations or logic, so the code that reads it decides what each
 * flag does.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Data.Entity.Spatial;
    
    public class TAB_OrdensServicosNewConfigurador
    {
        public int Cod { get; set; }
        /// <summary>
        /// Plain bools and ints are non-nullable, so a new instance starts at false or 0 until it
        /// is loaded or set, while the Nullable&lt;bool&gt; settings can also be null.
        /// </summary>
        public bool UsarControlePermissaoStatus { get; set; }
        public bool UsarControleStatusFaturamento { get; set; }
        public bool UsarControleEntregaProduto { get; set; }
        public bool UsarControleUsuarioSenhaEntregaEstornoProduto { get; set; }
        public int QuantidadeViasImpressao { get; set; }
        public Nullable<bool> SolicitarComponentesProdutos { get; set; }
        public Nullable<bool> SolicitarGradeProdutos { get; set; }
        public Nullable<bool> SolicitarTabelaPrecoComposicaoItens { get; set; }
        public int ConsideraValorComposicao { get; set; }
        public int CodTipoDocumentoAdiantamento { get; set; }
        public int CodTipoDocumentoFormasPagamentoAdiantamento { get; set; }
        public Nullable<bool> EnviarObservacoesDadosAdicionaisNotaFiscal { get; set; }
        public Nullable<bool> UtilizarRegrasPromocoesOS { get; set; }
        public Nullable<bool> HabilitarValorPadraoComposicaoProduto { get; set; }
    }
}
