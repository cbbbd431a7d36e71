/*
 * Describes a document-sending rule with child collections of companies, natures of operation,
 * products, product groups, clients and files, and validates and audits changes to it. Validar
 * stores the type and context, then the base validation reaches the overrides. Insert and update
 * check the description and required children and then write an audit entry. Delete first marks
 * every loaded child collection for removal in _db and then audits. The audit either writes a text
 * line or compares the stored row with this instance, depending on the path.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations.Schema;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RegrasEnvioDocumentos : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The context passed here becomes _db for the overrides, so child removals and audit
        /// writes go to it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarCampos();
            // Insert and delete pass true and write a text entry. Update passes false, which
            // compares this instance with the row as stored.
            GravaAuditoria(true);
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
            GravaAuditoria(false);
        }

        protected override void ValidarAoCancelar()
        {
        }

        /// <summary>
        /// Children are removed before auditing so they are queued for deletion in the same context
        /// as the parent. The text entry still reads Cod and Descricao from this instance.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            RemoveRegistrosEstrangeiros();
            GravaAuditoria(true);
        }

        private void AjustarCampos()
        {

        }

        private void ValidarCampos()
        {
            string mensagemCampoNaoPreenchido = string.Empty;
            // A collection counts as empty when it is null or has no items, and these three flags
            // feed the either-or rule below.
            bool containDocumentosProdutosIsEmtpy = (this.TAB_RegrasEnvioDocumentosProdutos == null || this.TAB_RegrasEnvioDocumentosProdutos.Count == 0);
            bool containDocumentosProdutosGruposIsEmtpy = (TAB_RegrasEnvioDocumentosProdutosGrupos == null || this.TAB_RegrasEnvioDocumentosProdutosGrupos.Count == 0);
            bool containDocumentosNaturezasIsEmtpy = (this.TAB_RegrasEnvioDocumentosNaturezas == null || this.TAB_RegrasEnvioDocumentosNaturezas.Count == 0);

            if (string.IsNullOrWhiteSpace(this.Descricao))
            {
                mensagemCampoNaoPreenchido = "Informe uma descrição.";
                _inconformidades.Add(new RegraInvalida(mensagemCampoNaoPreenchido, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentos>(x => x.Descricao)));
            }

            // Missing description and missing companies are collected as inconformidades without
            // stopping, so both can be reported together.
            if (TAB_RegrasEnvioDocumentosEmpresas == null || this.TAB_RegrasEnvioDocumentosEmpresas.Count == 0)
            {
                mensagemCampoNaoPreenchido = "Informe ao menos uma empresa.";
                _inconformidades.Add(new RegraInvalida(mensagemCampoNaoPreenchido, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosEmpresas>(x => x.CodEmpresas)));
            }

            // The rule needs at least one product, product group or nature. For example, one
            // nature with no products or groups passes, while all three empty throws. Unlike the
            // checks above it throws at once, listing the three property names, so ValidarCampos
            // ends here and GravaAuditoria in the insert and update paths is not reached.
            if (containDocumentosProdutosIsEmtpy && containDocumentosProdutosGruposIsEmtpy && containDocumentosNaturezasIsEmtpy)
            {
                mensagemCampoNaoPreenchido = "Informe ao menos um produto, ou um grupo de produto ou uma natureza de operação.";

                List<AttributeValidation> attributeValidations = new List<AttributeValidation>();
                attributeValidations.Add(new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosProdutos>(x => x.CodProdutos)));
                attributeValidations.Add(new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosProdutosGrupos>(x => x.CodProdutosGrupos)));
                attributeValidations.Add(new AttributeValidation(ReflectionHelper.RecuperaNomeDaPropriedade<TAB_RegrasEnvioDocumentosNaturezas>(x => x.CodNaturezaOperacao)));

                throw new RegraDeNegocioException(mensagemCampoNaoPreenchido, attributeValidations);
            }
        }

        private void GravaAuditoria(bool incluirExcluir)
        {

            if (incluirExcluir)
            {
                // Only the insert and delete paths reach this text entry, which records Cod and Descricao.
                new Auditoria(_db).Gravar(auditoriaAcao, $"{(auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Regra de Envio de Documentos [{Cod.ToString()} - {Descricao}]", "RegrasEnvioDocumentos", Cod.ToString(), "", false);
            }
            else
            {
                // A new context is used because Find on _db first looks at entities it already
                // tracks and could return this same instance, making old and new identical. The
                // fresh context reads the row as stored.
                TAB_RegrasEnvioDocumentos regraAntigo = new DataBaseEntities().TAB_RegrasEnvioDocumentos.Find(Cod);
                TAB_RegrasEnvioDocumentos regraAtualizado = this;

                new Auditoria(_db).Gravar(regraAntigo, regraAtualizado, _db, "RegrasEnvioDocumentos");
            }

        }

        private void RemoveRegistrosEstrangeiros()
        {
            // Each collection is skipped when null, for example when it was not loaded. Removal
            // goes through the matching set on _db, so the deletion takes effect when that context
            // saves.
            if (this.TAB_RegrasEnvioDocumentosEmpresas != null) _db.TAB_RegrasEnvioDocumentosEmpresas.RemoveRange(this.TAB_RegrasEnvioDocumentosEmpresas);
            if (this.TAB_RegrasEnvioDocumentosNaturezas != null) _db.TAB_RegrasEnvioDocumentosNaturezas.RemoveRange(this.TAB_RegrasEnvioDocumentosNaturezas);
            if (this.TAB_RegrasEnvioDocumentosClientes != null) _db.TAB_RegrasEnvioDocumentosClientes.RemoveRange(this.TAB_RegrasEnvioDocumentosClientes);
            if (this.TAB_RegrasEnvioDocumentosProdutos != null) _db.TAB_RegrasEnvioDocumentosProdutos.RemoveRange(this.TAB_RegrasEnvioDocumentosProdutos);
            if (this.TAB_RegrasEnvioDocumentosProdutosGrupos != null) _db.TAB_RegrasEnvioDocumentosProdutosGrupos.RemoveRange(this.TAB_RegrasEnvioDocumentosProdutosGrupos);
            if (this.TAB_RegrasEnvioDocumentosArquivos != null) _db.TAB_RegrasEnvioDocumentosArquivos.RemoveRange(this.TAB_RegrasEnvioDocumentosArquivos);
        }

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public bool? Ativo { get; set; }
        public bool? EnviarEmail { get; set; }

        public virtual ICollection<TAB_RegrasEnvioDocumentosArquivos> TAB_RegrasEnvioDocumentosArquivos { get; set; }
        public virtual ICollection<TAB_RegrasEnvioDocumentosClientes> TAB_RegrasEnvioDocumentosClientes { get; set; }
        public virtual ICollection<TAB_RegrasEnvioDocumentosEmpresas> TAB_RegrasEnvioDocumentosEmpresas { get; set; }
        public virtual ICollection<TAB_RegrasEnvioDocumentosNaturezas> TAB_RegrasEnvioDocumentosNaturezas { get; set; }
        public virtual ICollection<TAB_RegrasEnvioDocumentosProdutos> TAB_RegrasEnvioDocumentosProdutos { get; set; }
        public virtual ICollection<TAB_RegrasEnvioDocumentosProdutosGrupos> TAB_RegrasEnvioDocumentosProdutosGrupos { get; set; }
    }
}
