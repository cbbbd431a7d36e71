/*
 * Validates and normalizes one filter or parameter definition of the report generator before it is
 * saved or deleted. Validar stores the validation kind and the data context in inherited fields
 * and then hands over to the base Validar. The insert and update hooks run AjustaCampos,
 * ValidarCampos and ValidarRegistroDuplicado in that order. Each step adds RegraInvalida entries
 * to the shared _inconformidades list instead of throwing. AjustaCampos must run first: it clears
 * fields that do not fit the chosen component and turns a null Nome into an empty string that
 * later checks read. Owned items are removed through the context passed to Validar.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_GeradorRelatoriosFiltrosParametros : EntidadeRN, IEntidade
    {
        /// <summary>
        /// Both fields must be set before the base Validar runs, because ValidarRegistroDuplicado
        /// queries _db and RemoveRegistrosEstrangeiros changes it.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        /// <summary>
        /// Insert and update share the same three steps. Their order matters because ValidarCampos
        /// calls Nome.Length and Nome.Trim, which are safe on a null Nome only after AjustaCampos
        /// has replaced it with an empty string.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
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

        /// <summary>
        /// The foreign key to the items is mapped without cascade delete, so the items are marked
        /// for removal in the context here, before the row itself goes.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            RemoveRegistrosEstrangeiros();
        }

        #region Validacoes


        /// <summary>
        /// Normalizes the row in place. Zero foreign keys become null, and fields that belong to
        /// other component types are reset so their stale values are not stored.
        /// </summary>
        private void AjustaCampos()
        {
            // Zero means nothing was chosen, so it is stored as null and the nullable foreign key
            // then holds no reference.
            if (CodGeradorRelatorios == 0)
                CodGeradorRelatorios = null;

            if (CodUsuarios.Int() == 0)
                CodUsuarios = null;

            // Every space is removed, not only the ends, so "$Filtro Empresa()" becomes
            // "$FiltroEmpresa()". A null Nome becomes empty, which ValidarCampos then reports as
            // missing.
            Nome = (Nome ?? string.Empty).Replace(" ", "");

            // A period always compares with greater-or-equal and less-or-equal, whatever operation
            // was chosen before.
            if (this.Componente == GeradorRelatoriosComponente.Periodo)
                this.Operacao = GeradorRelatoriosOperacao.MaiorIgualMenorIgual;
           
            if (this.Componente != GeradorRelatoriosComponente.Texto)
                this.TipoCampo = null;

            // Only list and radio button components keep a source type, a custom SQL query and
            // items. For any other component all three are dropped, including items already
            // attached in the context.
            if (this.Componente != GeradorRelatoriosComponente.Lista && this.Componente != GeradorRelatoriosComponente.RadioButton)
            {
                this.TipoComponente = null;
                RemoveRegistrosEstrangeiros();
                this.ConsultaSQLComponentePersonalizado = null;
            }

            // Multi-select survives only for a Filtro whose component is not Checkbox, Data,
            // Periodo, RadioButton or Texto. For example, a Filtro with Lista keeps it, while
            // every Parametro gets false.
            if (
                !(this.TipoRegistro == GeradorRelatoriosTipoRegistro.Filtro &&
                this.Componente != GeradorRelatoriosComponente.Checkbox &&
                this.Componente != GeradorRelatoriosComponente.Data &&
                this.Componente != GeradorRelatoriosComponente.Periodo &&
                this.Componente != GeradorRelatoriosComponente.RadioButton) || this.Componente == GeradorRelatoriosComponente.Texto
               )
            {
                this.PermiteMultiplaSelecaoItens = false;
            }

            // The two sources exclude each other: a database source drops the custom items, and a
            // custom source drops the SQL query.
            switch (TipoComponente)
            {
                case GeradorRelatoriosTipoComponente.BancoDados:
                    RemoveRegistrosEstrangeiros();
                    break;
                case GeradorRelatoriosTipoComponente.Personalizado:
                    this.ConsultaSQLComponentePersonalizado = null;
                    break;
            }
        }

        /// <summary>
        /// Checks required fields, lengths and naming patterns. It adds one entry per broken rule,
        /// so a single bad Nome can produce several entries at once.
        /// </summary>
        private void ValidarCampos()
        {
            if (TipoRegistro.Int() == 0)
                _inconformidades.Add(new RegraInvalida("Tipo de registro não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.TipoRegistro)));

            if (string.IsNullOrEmpty(Descricao) || string.IsNullOrWhiteSpace(Descricao))
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Descricao)));

            // A null Descricao is already reported above, so this test checks for null only to
            // avoid an exception.
            if (Descricao != null && Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição não deve conter mais que 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Descricao)));

            if (Ordem == 0)
                _inconformidades.Add(new RegraInvalida("Ordem deve ser maior que 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Ordem)));

            if (string.IsNullOrEmpty(Nome) || string.IsNullOrWhiteSpace(Nome))
                _inconformidades.Add(new RegraInvalida("Nome não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));

            if (Nome.Length > 150)
                _inconformidades.Add(new RegraInvalida("Nome não deve conter mais que 150 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));

            if (Componente.Int() == 0)
                _inconformidades.Add(new RegraInvalida("Componente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Componente)));

            if (Nome.Trim().Contains(" "))
                _inconformidades.Add(new RegraInvalida("Nome não deve conter espaços em branco entre as palavras.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));


            // Name patterns depend on the row kind: a Filtro must look like $Name() and a
            // SQL-query Parametro like #Name().
            switch (TipoRegistro)
            {
                case GeradorRelatoriosTipoRegistro.Filtro:

                    // "$()" passes the prefix and suffix test but has length 3, so this rule
                    // demands at least one character between them. "$A()" has length 4 and passes.
                    if (Nome.Length < 4)
                        _inconformidades.Add(new RegraInvalida("Filtro SQL não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));

                    if (!Nome.StartsWith("$") || !Nome.EndsWith("()"))
                        _inconformidades.Add(new RegraInvalida("Filtro SQL não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));

                    // A report generator is built on the same context only to read its reserved
                    // names. Nome is rejected when its text up to the first ')' occurs inside any
                    // of those names. For "$FiltroEmpresa()" the searched text is
                    // "$FiltroEmpresa(", which matches a reserved "$FiltroEmpresa()".
                    if (new GeradorRelatorios(_db, null).
                        _palavrasReservadas.Where(x => x.Contains(Nome.Split(')')[0])).Count() > 0)
                    {
                        _inconformidades.Add(new RegraInvalida("Filtro SQL deve ser diferente das palavras reservadas [$FiltroTabelaPreco(), $FiltroNatureza(), $FiltroEmpresa(), $FiltroVendedor(), $FiltroBancos()].", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));
                    }


                    // For Periodo, AjustaCampos has already filled this value, so the check only
                    // matters for other components.
                    if (Operacao.Int() == 0)
                        _inconformidades.Add(new RegraInvalida("Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Operacao)));

                    break;

                case GeradorRelatoriosTipoRegistro.Parametro:

                    if (TipoParametro.Int() == 0)
                        _inconformidades.Add(new RegraInvalida("Tipo do parâmetro não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.TipoParametro)));

                    // Other parameter types need no name pattern beyond the general rules above.
                    if (TipoParametro == GeradorRelatoriosTipoParametro.ParametroConsultaSQL)
                    {
                        if (Nome.Length < 4)
                            _inconformidades.Add(new RegraInvalida("Parâmetro não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));

                        if (!Nome.StartsWith("#") || !Nome.EndsWith("()"))
                            _inconformidades.Add(new RegraInvalida("Parâmetro não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));
                    }

                    break;
            }

            // AjustaCampos nulled TipoComponente for every other component, so only these two
            // cases can reach the source checks.
            switch (Componente)
            {
                case GeradorRelatoriosComponente.Lista:
                case GeradorRelatoriosComponente.RadioButton:

                    if (TipoComponente.Int() == 0)
                        _inconformidades.Add(new RegraInvalida("Tipo do Componente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.TipoComponente)));
                    else
                    {
                        switch (TipoComponente)
                        {
                            case GeradorRelatoriosTipoComponente.BancoDados:

                                if (string.IsNullOrEmpty(ConsultaSQLComponentePersonalizado) || string.IsNullOrWhiteSpace(ConsultaSQLComponentePersonalizado))
                                    _inconformidades.Add(new RegraInvalida("Consulta SQL não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.ConsultaSQLComponentePersonalizado)));

                                // A true result from ValidaOperacoesSQL is treated as a violation,
                                // and the message names the statements that are refused.
                                if (ValidacoesHelper.ValidaOperacoesSQL(ConsultaSQLComponentePersonalizado))
                                {
                                    _inconformidades.Add(new RegraInvalida("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.ConsultaSQLComponentePersonalizado)));
                                }

                                break;

                            case GeradorRelatoriosTipoComponente.Personalizado:

                                // The error is keyed to a grid name instead of a property. The
                                // null test covers a collection that was replaced after
                                // construction.
                                if (TAB_GeradorRelatoriosFiltrosParametrosItens == null || TAB_GeradorRelatoriosFiltrosParametrosItens.Count == 0)
                                {
                                    _inconformidades.Add(new RegraInvalida("Nenhum item adicionado para o " + (TipoRegistro == GeradorRelatoriosTipoRegistro.Filtro ? "filtro" : "parâmetro") + " personalizado.", "gridFiltrosParametrosItens"));
                                }

                                break;
                        }
                    }

                    break;
            }
        }

        /// <summary>
        /// Looks for another row of the same report that has the same Nome or the same Descricao.
        /// Excluding its own Cod lets an update keep its current values without matching itself.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var listaDuplicados = _db.TAB_GeradorRelatoriosFiltrosParametros.Where(c =>
                            (c.Nome.Equals(this.Nome) || c.Descricao.Equals(this.Descricao)) &&
                            c.CodGeradorRelatorios == this.CodGeradorRelatorios &&
                            c.Cod != this.Cod);

            // Count sends the query to the database at this point.
            if (listaDuplicados.Count() > 0)
            {
                _inconformidades.Add(new RegraInvalida((TipoRegistro == GeradorRelatoriosTipoRegistro.Filtro ? "Filtro" : "Parâmetro") + " já cadastrado com esta descrição ou nome.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Descricao)));
                // The empty-message entry flags the Nome field as well, while the text itself
                // appears only once, on Descricao.
                _inconformidades.Add(new RegraInvalida(string.Empty, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosFiltrosParametros>(x => x.Nome)));
            }
        }

        /// <summary>
        /// RemoveRange only marks the items as deleted in the context. They leave the database when
        /// the context saves its changes.
        /// </summary>
        private void RemoveRegistrosEstrangeiros()
        {
            if (TAB_GeradorRelatoriosFiltrosParametrosItens != null)
                _db.TAB_GeradorRelatoriosFiltrosParametrosItens.RemoveRange(TAB_GeradorRelatoriosFiltrosParametrosItens);
        }

        #endregion Validacoes

        #region Propriedades
        public int Cod { get; set; }
        /// <summary>
        /// AjustaCampos turns zero into null, and duplicate names and descriptions are only checked
        /// among rows with the same value here.
        /// </summary>
        public Nullable<int> CodGeradorRelatorios { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public GeradorRelatoriosComponente Componente { get; set; }
        public string ConsultaSQLComponentePersonalizado { get; set; }
        public string Descricao { get; set; }
        public bool PermiteMultiplaSelecaoItens { get; set; }
        public string Nome { get; set; }
        public bool Opcional { get; set; }
        public Nullable<GeradorRelatoriosOperacao> Operacao { get; set; }
        public int Ordem { get; set; }
        public Nullable<GeradorRelatoriosTipoCampo> TipoCampo { get; set; }
        public Nullable<GeradorRelatoriosTipoComponente> TipoComponente { get; set; }
        public Nullable<GeradorRelatoriosTipoParametro> TipoParametro { get; set; }
        public GeradorRelatoriosTipoRegistro TipoRegistro { get; set; }
        public virtual TAB_GeradorRelatorios TAB_GeradorRelatorios { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual ICollection<TAB_GeradorRelatoriosFiltrosParametrosItens> TAB_GeradorRelatoriosFiltrosParametrosItens { get; set; }
        #endregion Propriedades

        #region Construtores
        public TAB_GeradorRelatoriosFiltrosParametros()
        {
            // Starting with an empty set means a new row counts as having no items rather than a
            // null collection.
            this.TAB_GeradorRelatoriosFiltrosParametrosItens = new HashSet<TAB_GeradorRelatoriosFiltrosParametrosItens>();
        }
        #endregion Construtores
    }
}
