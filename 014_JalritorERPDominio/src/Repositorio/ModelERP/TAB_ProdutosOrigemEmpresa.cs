/*
 * Validates a product-origin entry for one company and records an audit line. Validar sets the
 * validation kind and context and runs the base validation. The insert hook checks the required
 * codes and duplicates, while the update hook checks only the codes. Validar then writes an audit
 * entry keyed by this row's Cod.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using Evvavex.Util;
    using Jalritor.ERP.Dominio.RegrasDeNegocio;
    using Jalritor.Util;
    using Jalritor.Util.UI;
    using System;
    using System.ComponentModel.DataAnnotations.Schema;
    using System.Linq;

    public class TAB_ProdutosOrigemEmpresa : EntidadeRN, IEntidade
    {
        public TAB_ProdutosOrigemEmpresa()
        { }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }

        public int CodProdutos { get; set; }

        public int CodEmpresas { get; set; }

        public byte Origem { get; set; }

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
           
            // The audit text says Excluiu only for the Excluiu action and Gravou otherwise, for
            // example Gravou Origem 1 do Produto 10 da Empresa 2.
            new Auditoria(_db).Gravar(auditoriaAcao, String.Format("{0} Origem {1} do Produto {2} da Empresa {3}.", (auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou"), Origem, CodProdutos, CodEmpresas), "ProdutosOrigemEmpresa", this.Cod.ToString(), String.Empty, false);
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        { }

        protected override void ValidarAoExcluir()
        { }

        private void ValidarCampos()
        {
            // A code of zero means the key was never filled in. Each missing key adds its own
            // message, so both can be reported together.
            if (ConversorHelper.Int(CodProdutos) == 0)
                _inconformidades.Add(new RegraInvalida("Produto não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosOrigemEmpresa>(x => x.CodProdutos)));

            if (ConversorHelper.Int(CodEmpresas) == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosOrigemEmpresa>(x => x.CodEmpresas)));
        }

        private void ValidarRegistroDuplicado()
        {
            // Only the product and company pair decides a duplicate, not Origem. If product 10
            // already has an origin for company 2, any new row for 10/2 is refused, and the
            // message is tied to Origem.
            var existeRegistro = _db.TAB_ProdutosOrigemEmpresa.Where(p => p.Cod != Cod && p.CodProdutos == CodProdutos && p.CodEmpresas == CodEmpresas);
            if (existeRegistro.Count() > 0)
            {
                string msgOIrigem = String.Format("Origem já cadastrada para o produto {0} empresa {1}.", CodProdutos, CodEmpresas);

                _inconformidades.Add(new RegraInvalida(msgOIrigem, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_ProdutosOrigemEmpresa>(x => x.Origem)));
            }
        }
    }
}
