/*
 * Stores a document-number counter for a TipoDocumento, optionally scoped to a company
 * (CodEmpresas) and a year (Ano). Insert and update first turn zero company and year into null.
 * They then check year format and number limit for a few types, and reject a second row with the
 * same type, company and year. After validation, Validar writes an audit message naming the active
 * user and whether the record is being edited or created.
 */
using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Jalritor.Util;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_NumeracaoDocumentos : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;

            _db = db;

            Validar();

            // A positive Cod means an existing row is being edited; 0 means a new one.
            string acao = Cod > 0
                ? "editou o numero de um documento para"
                : "salvou novo documento com";

            // Example: user "Ana", code 3, saving new number 10 of a type for company 2, year
            // 2024, gives "Usuario Ana de numero 3 salvou novo documento com numero: 10, de tipo
            // ..., empresa 2, ano 2024".
            string msg = String.Format("Usuario {0} de numero {1} {2} numero: {3}, de tipo {4}, empresa {5}, ano {6}", 
                                       _db.UsuarioAtivo.Descricao, _db.UsuarioAtivo.Cod, acao, Numero, TipoDocumento, CodEmpresas, Ano);

            Auditoria auditoria = new Auditoria(_db);
            // The audit key is this row's Cod; for a new row not yet saved it is whatever Cod
            // holds at this point.
            auditoria.Gravar(auditoriaAcao, msg, "TAB_NumeracaoDocumentos.Cod", Cod.ToString());



        }
        #region Toda validação que o objeto deve fazer ao incluir ou atualizar
        protected override void ValidarAoIncluir()
        {
            // This must run before the other steps, so that the format and duplicate checks see
            // null rather than 0 for company and year.
            AjustaCampos();

            ValidarCampos();

            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();

            ValidarCampos();

            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {

        }

        protected override void ValidarAoExcluir()
        {
        }
        #endregion Toda validação que o objeto deve fazer ao incluir ou atualizar
        #region Ajusta Campos

        private void AjustaCampos()
        {
            // A zero from the form becomes null, so "no company" and "no year" are stored and
            // compared as null.
            if (this.CodEmpresas == 0) this.CodEmpresas = null;
            if (this.Ano == 0) this.Ano = null;
        }

        #endregion Ajusta Campos

        #region Validar Campos
        private void ValidarCampos()
        {

            // Year and number rules apply only to the default type and the two types named below;
            // other types may be saved without a year.
            if (this.TipoDocumento == default(RegrasDeNegocio.NumeracaoDocumentos.TipoNumeracaoDocumento) ||
                this.TipoDocumento == RegrasDeNegocio.NumeracaoDocumentos.TipoNumeracaoDocumento.rastreabilidade_TAB_LaudosVistorias_Numero ||
                this.TipoDocumento == RegrasDeNegocio.NumeracaoDocumentos.TipoNumeracaoDocumento.TAB_SementesTermoAditivo_NumeroTermo)
            {
                // After AjustaCampos, a 0 year is already null, so this branch is reached with
                // null.
                if (this.Ano == null || this.Ano == 0)
                {
                    _inconformidades.Add(new RegraInvalida("Ano não informado",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NumeracaoDocumentos>(x => x.Ano)));
                }
                else
                {
                    // The year is judged by digit count: 210 ("210", 3 chars) is rejected, and
                    // 2010 is accepted.
                    if (this.Ano.ToString().Length < 4)
                    {
                        _inconformidades.Add(new RegraInvalida("Formato de ano inválido. Insira o ano no formato AAAA (ex: 2010).",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NumeracaoDocumentos>(x => x.Ano)));
                    }
                    else if (this.Numero >= 1000000)
                    {
                        _inconformidades.Add(new RegraInvalida("O Número\u00A0máximo\u00A0é 1.000.000.\u00A0Não\u00A0é\u00A0possível\u00A0gravar.",
                            ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NumeracaoDocumentos>(x => x.Numero)));
                    }
                }
            }

        }
        #endregion Validar Campos

        #region ValidarRegistroDuplicado
        private void ValidarRegistroDuplicado()
        {
            // A duplicate is another row (different Cod) with the same year, company and type.
            // Both the year and the company may be null after AjustaCampos.
            var resgitroduplicado = _db.TAB_NumeracaoDocumentos.Where(nd => 
                                                                          nd.Ano == this.Ano && 
                                                                         nd.Cod != this.Cod && 
                                        nd.CodEmpresas == this.CodEmpresas &&  nd.TipoDocumento == TipoDocumento);

            if (resgitroduplicado.Count() > 0)
            {
                // The message speaks of the year, but the match also covers company and type, and
                // the rule is attached to Ano.
                _inconformidades.Add(new RegraInvalida("Ano já cadastrado para essa empresa.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_NumeracaoDocumentos>(x => x.Ano)));
            }
        }

        #endregion ValidarRegistroDuplicado

        public int Cod { get; set; }
        public RegrasDeNegocio.NumeracaoDocumentos.TipoNumeracaoDocumento TipoDocumento { get; set; }
        public int? CodEmpresas { get; set; }
        /// <summary>
        /// Nullable, so a counter can exist without a year; the year checks above apply only to
        /// some types.
        /// </summary>
        public int? Ano { get; set; }
        public int Numero { get; set; }

        public virtual TAB_Empresas TAB_Empresas { get; set; }
    }
}
