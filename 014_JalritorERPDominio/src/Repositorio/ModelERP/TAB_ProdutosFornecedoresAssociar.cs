/*
 * Maps a supplier's own product code (CodProdutosAssociar), optionally with a barcode and a
 * company, to an internal product, with a multiplier and a divisor. Validar stores the validation
 * type and context, runs base.Validar and then records an audit entry. On include and update,
 * AjustaCampos first clears the barcode for clients whose TipoAssociacaoProduto is 0.
 * ValidarCampos then checks the required fields and that the client exists, and
 * ValidarRegistroDuplicado rejects a second association of the same supplier code. Cancel and
 * delete add no checks.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Linq;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_ProdutosFornecedoresAssociar : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool copiandoAssociacao = false)
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;

            base.Validar();

            // The audit text names the client code as the association and is keyed by Cod under
            // "ProdutosAssociacoes".
            Auditoria auditoria = new Auditoria(this._db);
            auditoria.Gravar(this.auditoriaAcao, $"{(this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} associação do produto. Associação [{this.CodClientes}], Produto [{this.CodProdutos}]", "ProdutosAssociacoes", this.Cod.ToString());
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodProdutos { get; set; }
        public int? CodClientes { get; set; }
        public int? CodEmpresas { get; set; }
        public string CodProdutosAssociar { get; set; }
        public decimal? Multiplicador { get; set; }
        public string CodigoBarras { get; set; }
        public decimal? Divisor { get; set; }

        public virtual TAB_Produtos TAB_Produtos { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }

        protected override void ValidarAoIncluir()
        {
            this.AjustaCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.AjustaCampos();
            this.ValidarCampos();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustaCampos()
        {
            // Only a positive client code triggers the lookup. If no client is found, the
            // null-conditional yields null, the comparison with 0 is false and CodigoBarras is
            // left unchanged.
            if ((this.CodClientes ?? 0) > 0)
            {
                TAB_Clientes cliente = this._db.TAB_Clientes.Find(this.CodClientes);
                if ((int?)cliente?.TipoAssociacaoProduto == 0)
                    this.CodigoBarras = string.Empty;
            }
        }

        private void ValidarCampos()
        {
            if ((this.CodProdutos ?? 0) == 0)
                this._inconformidades.Add(new RegraInvalida("Produto da associação não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFornecedoresAssociar>(x => x.CodProdutos)));

            if ((this.CodClientes ?? 0) == 0)
                this._inconformidades.Add(new RegraInvalida("Fornecedor a ser associado não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFornecedoresAssociar>(x => x.CodClientes)));

            // The company is required only when the general configuration enables association per
            // company.
            if ((this.CodEmpresas ?? 0) == 0 && this._db.ConfGeral.HabilitaAssociacaoProdutosPorEmpresa)
                this._inconformidades.Add(new RegraInvalida("Empresa a ser associada não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFornecedoresAssociar>(x => x.CodEmpresas)));

            // A code that matches no client row adds this message.
            TAB_Clientes cliente = this._db.TAB_Clientes.Find(this.CodClientes);
            if (cliente == null)
                this._inconformidades.Add(new RegraInvalida("Fornecedor a associar não existe no cadastro, verifique.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFornecedoresAssociar>(x => x.CodClientes)));

            if (string.IsNullOrEmpty(this.CodProdutosAssociar))
                this._inconformidades.Add(new RegraInvalida("Código do produto a associar não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosFornecedoresAssociar>(x => x.CodProdutosAssociar)));
        }

        private void ValidarRegistroDuplicado()
        {
            // A missing client and a null association type both fall back to 0.
            int tipoAssocicao = this._db.TAB_Clientes.Where(cli => cli.Cod == this.CodClientes).Select(cli => cli.TipoAssociacaoProduto).FirstOrDefault() ?? 0;
            // The candidates are other associations (this row's own Cod is excluded) of the same
            // client and company whose internal product is active. The supplier code is compared
            // case-insensitively, as written.
            var q = this._db.TAB_ProdutosFornecedoresAssociar
                .Join(this._db.TAB_Produtos, c => c.CodProdutos, p => p.Cod, (c, p) => new { c, p })
                .Where(w => w.c.Cod != this.Cod && w.c.CodClientes == this.CodClientes && w.c.CodEmpresas == this.CodEmpresas && w.p.Ativo == true && w.c.CodProdutosAssociar.Equals(this.CodProdutosAssociar, StringComparison.OrdinalIgnoreCase))
                .Select(s => s.c);

            // With association type 1, the barcode is part of the key. Supplier code "A1" with
            // barcode "789" and "a1" with "790" can coexist, while under type 0 the second would
            // be a duplicate.
            if (tipoAssocicao == 1)
            {
                q = q.Where(x => x.CodigoBarras == CodigoBarras);
            }

            // Any match adds a single message that names the product and, when CodEmpresas is
            // positive, the company.
            if (q.Any())
                this._inconformidades.Add(new RegraInvalida($"Este produto já está associado em outro produto para esse fornecedor. " +
                    $"[Produto: {this.CodProdutos}] {((this.CodEmpresas ?? 0) > 0 ? $"Empresa: {this.CodEmpresas}" : "")}", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_Cidades>(x => x.Descricao)));
        }
    }
}
