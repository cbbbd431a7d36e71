/*
 * Validates vehicle detail data attached to a stock entry and records an audit line. Validar keeps
 * the company and product codes passed by the caller in fields, runs the base validation, then
 * writes the audit entry. Insert runs AjustaCampos, ValidarCampos and the duplicate check in that
 * order, while update skips the duplicate check. The duplicate check works through the stock
 * table: a vehicle counts as already registered when another detail row points to stock with the
 * same company, product and lot.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq;

    public class TAB_ProdutosVeiculosDetalhes : EntidadeRN, IEntidade
    {
        /// <summary>
        /// These caller-supplied codes are used only by ValidarRegistroDuplicado, and only when the
        /// referenced stock row is not found.
        /// </summary>
        private int _codEmpresas;
        private int _codProdutos;

        public TAB_ProdutosVeiculosDetalhes()
        { }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int? CodProdutosEstoque { get; set; }

        public int? CodUsuarios { get; set; }

        public string Chassi { get; set; }

        public int? CodigoCor { get; set; }

        public string DescricaoCor { get; set; }

        public string Potencia { get; set; }

        public int? Cilindradas { get; set; }

        public string NumeroSerie { get; set; }

        public int? TipoCombustivel { get; set; }

        public string NumeroMotor { get; set; }

        public decimal? CapacidadeMaximaTracao { get; set; }

        public int? DistanciaEntreEixos { get; set; }

        public int? AnoModelo { get; set; }

        public int? AnoFabricacao { get; set; }

        public string TipoPintura { get; set; }

        public TipoVeiculoDetalhes? TipoVeiculo { get; set; }

        public int? EspecieVeiculo { get; set; }

        public string CondicaoVIN { get; set; }

        public CondicaoVeiculoDetalhe? CondicaoVeiculo { get; set; }

        public string CodigoMarcaModelo { get; set; }

        public CodigoCorDenatran? CodigoCorDenatran { get; set; }

        public int? CapacidadeMaximaLotacao { get; set; }

        public virtual TAB_ProdutosEstoque TAB_ProdutosEstoque { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, int codEmpresas, int codProdutos)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            _codEmpresas = codEmpresas;
            _codProdutos = codProdutos;

            Validar();
            
            new Auditoria(_db).Gravar(auditoriaAcao, string.Format("{0} Produtos Veiculos Detalhes. [{1}]", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), Cod), "ProdutosVeiculosDetalhes", this.Cod.ToString(), String.Empty, false);
        }

        protected override void ValidarAoIncluir()
        {
            // AjustaCampos must run first so that zero keys are already null when the later checks
            // read them.
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado(); 
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        { }

        protected override void ValidarAoExcluir()
        { }

        private void AjustaCampos()
        {
            // Turns zero keys into null, treating zero the same as not set.
            if (CodUsuarios == 0)
                CodUsuarios = null;

            if (CodProdutosEstoque == 0)
                CodProdutosEstoque = null;
        }

        private void ValidarCampos()
        {
            // The lifted comparison CodUsuarios > 0 is false for null, so a missing user counts
            // the same as a non-positive one.
            if (CodProdutosEstoque == 0 && !(CodUsuarios > 0))
                _inconformidades.Add(new RegraInvalida("Código do Produto Estoque não encontrado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosVeiculosDetalhes>(x => x.CodProdutosEstoque)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Reads the referenced stock row to learn which company, product and lot this vehicle
            // belongs to.
            TAB_ProdutosEstoque estoqueExistente = _db.TAB_ProdutosEstoque.Where(e => e.Cod == CodProdutosEstoque).FirstOrDefault();

            int codEmpresas = 0;
            int codProdutos = 0;
            string lote = "";

            if (estoqueExistente != null)
            {
                codEmpresas = estoqueExistente.CodEmpresas;
                codProdutos = estoqueExistente.CodProdutos;
                lote = estoqueExistente.Lote;
            }
            else
            {
                // With no matching stock row, the caller's codes are used and the chassis is
                // compared as the lot. For example, company 3, product 50 and chassis C are
                // checked against stock rows for company 3, product 50 and lot C.
                codEmpresas = _codEmpresas;
                codProdutos = _codProdutos;
                lote = Chassi; 
            }
            
            // Joins every other detail row, by Cod, to its stock row and keeps the ones matching
            // the company, product and lot found above.
            List<TAB_ProdutosEstoque> listaEstoqueExistente = _db.TAB_ProdutosVeiculosDetalhes
                                                                 .Join(_db.TAB_ProdutosEstoque, v => v.CodProdutosEstoque, e => e.Cod, (v, e) => new { v, e })
                                                                 .Where(he => he.v.Cod != Cod && he.e.CodEmpresas == codEmpresas && he.e.CodProdutos == codProdutos && he.e.Lote == lote)
                                                                 .Select(he => he.e)
                                                                 .ToList();
            
            if (listaEstoqueExistente.Count() > 0)
            {
                // Only the first match feeds the message, and the error is tied to Chassi.
                string msgNumeroChassiExistente = String.Format("Produto(veículo) {0}  Lote {1} já cadastrado na empresa {2}.", listaEstoqueExistente[0].CodProdutos, listaEstoqueExistente[0].Lote, listaEstoqueExistente[0].CodEmpresas);

                _inconformidades.Add(new RegraInvalida(msgNumeroChassiExistente, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosVeiculosDetalhes>(x => x.Chassi)));
            }
        }
    }
}
