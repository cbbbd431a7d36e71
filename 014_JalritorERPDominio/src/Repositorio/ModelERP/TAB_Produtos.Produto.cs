// Members of TAB_Produtos that the product, price, sale and purchase rules read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Produtos : EntidadeRN, IEntidade
    {
        public decimal? AliquotaImpostoImportacao { get; set; }
        public string CertificadoInmetro { get; set; }
        public int? CodCategorias { get; set; }
        public int? CodExterno { get; set; }
        public int? CodProdutosGrade { get; set; }
        public int? ControlarGrade { get; set; }
        public int? ControlarLote { get; set; }
        public DateTime? DataCadastro { get; set; }
        public DateTime? DataUltimaAlteracao { get; set; }
        public string DescricaoReduzida { get; set; }
        public string GrupoSimilaridade { get; set; }
        public bool? KitProdutos { get; set; }
        public string NCM { get; set; }
        public string Observacoes { get; set; }
        public bool? PermiteAlterarDescricao { get; set; }
        public string PrincipioAtivo { get; set; }
        public string Referencia { get; set; }
        public string Texto { get; set; }
        public string UnidadeCompra { get; set; }
        public string UnidadeVenda { get; set; }
        public DateTime? ValidadeCertificadoInmetro { get; set; }

        /// <summary>
        /// Runs the validation of the given kind through the rule base (EntidadeRN). The product
        /// screen passes a third flag; no rule of the product's own that reads it is known.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool validarCadastro = true)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }
    }
}
