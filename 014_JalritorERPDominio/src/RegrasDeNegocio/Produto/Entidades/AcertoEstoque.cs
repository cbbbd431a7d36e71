/*
 * Carries the input for one stock-adjustment movement. That input is the product, company,
 * quantity, lot and serial, the cost figures, and the codes of the note, customer, deposit or
 * production involved. The constructor sets defaults so that callers fill in only what differs. By
 * default the date is now, the movement is a plain Acerto of the Estoque stock type, the lot,
 * serial and reason are empty, costs are updated, the lock check is off and the seed-production
 * discard flag is off.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Entidades
{
    public class AcertoEstoque
    {
        public AcertoEstoque()
        {
            // The date is taken when the object is built, not when the adjustment is applied, so
            // set Data explicitly when those differ.
            Data = DateTime.Now;
            Tipo = TipoAcertoEstoque.Acerto;
            // TipoEstoque is stored as a byte, so the enum value is cast.
            TipoEstoque = (byte)RegrasDeNegocio.Produto.Estoque.Entidades.TipoEstoque.Estoque;
            LocalEstoque = null;
            Lote = string.Empty;
            NumeroSerie = string.Empty;
            CodClientes = 0;
            AtualizaCustos = true;
            MotivoAcerto = string.Empty;
            // CustoBaseAVista starts at -1 rather than 0, and DataCustoBaseAVista starts at null.
            // Fields not set here, such as Custo, CodNotas or CodDepositos, keep 0.
            CustoBaseAVista = -1;
            DataCustoBaseAVista = null;
            DataAquisicao = null;
            validarBloqueioAcertoEstoque = false;
            DescarteProducaoSemente = false;
        }

        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        public DateTime Data { get; set; }
        public TipoAcertoEstoque Tipo { get; set; }
        public byte TipoEstoque { get; set; }
        public decimal Quantidade { get; set; }
        public string Lote { get; set; }
        public string NumeroSerie { get; set; }
        public bool AtualizaCustos { get; set; }
        public decimal Custo { get; set; }
        public decimal CustoMedio { get; set; }
        public int CodClientes { get; set; }
        public int CodNotas { get; set; }
        public int NumeroNota { get; set; }
        public decimal CustoCotacaoBruto { get; set; }
        public decimal CustoCotacaoIPI { get; set; }
        public decimal CustoCotacaoICMS { get; set; }
        public decimal CustoCotacaoFrete { get; set; }
        public decimal CustoCotacaoLiquido { get; set; }
        public decimal CustoCotacaoVariacao { get; set; }
        public string LocalEstoque { get; set; }
        public string MotivoAcerto { get; set; }

        /// <summary>
        /// Indica se o Movimendo de estoque irá validar se existe bloqueio de acerto de estoque
        /// </summary>
        public bool validarBloqueioAcertoEstoque { get; set; }
        public decimal CustoBaseAVista { get; set; }
        public DateTime? DataCustoBaseAVista { get; set; }
        public int CodDepositos { get; set; }
        public int CodPacking { get; set; }
        public int CodProducoesSementes { get; set; }
        public DateTime? DataAquisicao { get; set; }
        public int CodProducoes { get; set; }
        public int CodProducao { get; set; }
        public int CodAgroAtividades { get; set; }
        /// <summary>
        /// Seta na produto semente que a qunatidade realizada no acerto é um descarte
        /// </summary>
        public bool DescarteProducaoSemente { get; set; }
    }
}
