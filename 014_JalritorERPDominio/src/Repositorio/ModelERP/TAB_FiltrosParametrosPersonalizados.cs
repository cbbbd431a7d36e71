/*
 * Validates and normalizes a custom filter or parameter record before it is saved. The record
 * belongs either to a report-generator version or to a dashboard indicator, as chosen by Origem.
 * On insert and update, AjustaCampos first clears or forces fields that the chosen component and
 * record type cannot use. ValidarCampos, ValidarRegistroDuplicado and ValidaStatusVersao then add
 * RegraInvalida entries to _inconformidades. On delete, the manual item rows are handed to _db for
 * removal, and the version status is checked. Every check reads _db, so the public Validar
 * overload, which sets it, must be the entry point.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using Evvavex.Util;
using Jalritor.Util.UI;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Entity whose validation hooks fill the inherited _inconformidades list instead of throwing.
    /// </summary>
    public class TAB_FiltrosParametrosPersonalizados : EntidadeRN, IEntidade
    {
        #region construtor

        public TAB_FiltrosParametrosPersonalizados()
        {
            // Starting both navigation collections empty lets new instances be counted and
            // iterated without null checks.
            TAB_FiltrosParametrosPersonalizadosItens = new HashSet<TAB_FiltrosParametrosPersonalizadosItens>();
            TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros = new HashSet<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros>();
        }

        #endregion

        /// <summary>
        /// Stores the validation kind and the data context in the inherited fields that the hooks
        /// below read, then runs the base Validar.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // Normalization has to come first: it turns a null Nome into an empty string, and
            // ValidarCampos calls Nome.Length without a null guard.
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
            ValidaStatusVersao();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
            ValidaStatusVersao();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
            // The manual items are removed before the status check, so they are handed to _db even
            // when the version status then rejects the delete.
            RemoveRegistrosEstrangeiros();
            ValidaStatusVersao();
        }

        #region métodos privados

        /// <summary>
        /// Rewrites fields in place so that the stored record holds only what its component and
        /// type can use.
        /// </summary>
        private void AjustaCampos()
        {
            // A zero link id from input becomes null, meaning "no version" or "no user", rather
            // than a reference to row 0.
            if (CodGeradorRelatoriosVersoes == 0)
                CodGeradorRelatoriosVersoes = null;

            if (CodUsuarios.Int() == 0)
                CodUsuarios = null;

            // All spaces are stripped, so "Meu Filtro" is stored as "MeuFiltro".
            Nome = (Nome ?? string.Empty).Replace(" ", "");

            // A period component is always a range, so the operation is forced to greater-or-equal
            // and less-or-equal.
            if (Componente == ComponenteFiltrosParametros.Periodo)
                Operacao = OperacaoFiltrosParametros.MaiorIgualMenorIgual;

            if (Componente != ComponenteFiltrosParametros.Texto)
                TipoCampo = null;

            // Only list and radio-button components carry a component type, manual items or a
            // lookup query, so every other component loses all three.
            if(Componente != ComponenteFiltrosParametros.Lista && Componente != ComponenteFiltrosParametros.RadioButton)
            {
                TipoComponente = null;
                RemoveRegistrosEstrangeiros();
                ConsultaSQLComponentePersonalizado = null;
            }

            // Multiple selection survives only for Filtro records whose component is none of the
            // five listed here.
            if (TipoRegistro != TipoRegistroFiltrosParametros.Filtro ||
                Componente == ComponenteFiltrosParametros.Checkbox ||
                Componente == ComponenteFiltrosParametros.Data ||
                Componente == ComponenteFiltrosParametros.Periodo ||
                Componente == ComponenteFiltrosParametros.RadioButton ||
                Componente == ComponenteFiltrosParametros.ListaCRMProdutos)
            {
                PermiteMultiplaSelecaoItens = false;
            }

            // When the component is not a list or radio button, TipoComponente is already null
            // here, so neither case runs. BancoDados keeps the SQL query and drops the manual
            // items; Personalizado does the reverse.
            switch (TipoComponente)
            {
                case TipoComponenteFiltrosParametros.BancoDados:
                    RemoveRegistrosEstrangeiros();                   
                    break;

                case TipoComponenteFiltrosParametros.Personalizado:
                    ConsultaSQLComponentePersonalizado = null;                    
                    break;
            }
        }

        /// <summary>
        /// Collects every rule failure instead of stopping at the first, so one save can report
        /// several fields at once.
        /// </summary>
        private void ValidarCampos()
        {
            if (TipoRegistro.Int() == 0)
                _inconformidades.Add(new RegraInvalida("Tipo de registro não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.TipoRegistro)));

            // Descricao is required only when the value is asked on screen, but the 100-character
            // limit applies in all cases.
            if ((string.IsNullOrEmpty(Descricao) || string.IsNullOrWhiteSpace(Descricao)) && SolicitarParametroEmTela == SolicitarParametroEmTela.Sim)
                _inconformidades.Add(new RegraInvalida("Descrição não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Descricao)));

            if (Descricao != null && Descricao.Length > 100)
                _inconformidades.Add(new RegraInvalida("Descrição não deve conter mais que 100 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Descricao)));

            // Only a value of exactly zero is rejected here.
            if (Ordem == 0)
                _inconformidades.Add(new RegraInvalida("Ordem deve ser maior que 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Ordem)));

            if (string.IsNullOrEmpty(Nome) || string.IsNullOrWhiteSpace(Nome))
                _inconformidades.Add(new RegraInvalida("Nome não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

            if (Nome.Length > 150)
                _inconformidades.Add(new RegraInvalida("Nome não deve conter mais que 150 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

            if (Componente.Int() == 0 && SolicitarParametroEmTela == SolicitarParametroEmTela.Sim)
                _inconformidades.Add(new RegraInvalida("Componente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Componente)));          

            if (Nome.Trim().Contains(" "))
                _inconformidades.Add(new RegraInvalida("Nome não deve conter espaços em branco entre as palavras.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

            switch (TipoRegistro)
            {
                case TipoRegistroFiltrosParametros.Filtro:

                    // A Filtro name must look like "$X()": four characters at minimum, starting
                    // with "$" and ending in "()". A name failing both checks gets the same
                    // message twice.
                    if (Nome.Length < 4)
                        _inconformidades.Add(new RegraInvalida("Filtro SQL não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

                    if(!Nome.StartsWith("$") || !Nome.EndsWith("()"))
                        _inconformidades.Add(new RegraInvalida("Filtro SQL não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

                    // Everything before the first ")" is taken, and the check fails if any
                    // reserved word of a GeradorRelatorios built on _db contains it. For example,
                    // "$FiltroEmpresa()" yields "$FiltroEmpresa(", which a reserved word contains.
                    if (new GeradorRelatorios(_db, null)._palavrasReservadas.Where(x => x.Contains(Nome.Split(')')[0])).Count() > 0)
                        _inconformidades.Add(new RegraInvalida("Filtro SQL deve ser diferente das palavras reservadas [$FiltroTabelaPreco(), $FiltroNatureza(), $FiltroEmpresa(), $FiltroVendedor(), $FiltroBancos(), $FiltroUsuarioAtivo()].", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

                    if (Operacao.Int() == 0)
                        _inconformidades.Add(new RegraInvalida("Operação não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Operacao)));

                    break;

                case TipoRegistroFiltrosParametros.Parametro:
                    if (TipoParametro.Int() == 0)
                        _inconformidades.Add(new RegraInvalida("Tipo do parâmetro não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.TipoParametro)));

                    // A SQL-query parameter uses the "#Nome()" pattern instead of "$", and this
                    // one reserved name is refused as a parameter.
                    if (TipoParametro == TipoParametroFiltrosParametros.ParametroConsultaSQL)
                    {
                        if (Nome.Length < 4)
                            _inconformidades.Add(new RegraInvalida("Parâmetro não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

                        if (!Nome.StartsWith("#") || !Nome.EndsWith("()"))
                            _inconformidades.Add(new RegraInvalida("Parâmetro não informado no padrão correto.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));

                        if (Nome.Equals("#FiltroUsuarioAtivo()"))
                        {
                            _inconformidades.Add(new RegraInvalida("A palavra reservada #FiltroUsuarioAtivo() não pode ser usada como Parâmetro", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));
                        }
                    }

                    // A report parameter that is not asked on screen needs its own SQL query to
                    // get its value; the error is attached to the Descricao field.
                    if (TipoParametro == TipoParametroFiltrosParametros.ParametroRelatorio && SolicitarParametroEmTela == SolicitarParametroEmTela.Nao && (string.IsNullOrEmpty(ConsultaSQLParametro) || string.IsNullOrWhiteSpace(ConsultaSQLParametro)))
                        _inconformidades.Add(new RegraInvalida("Consulta SQL Parâmetro não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Descricao)));

                    break;
            }

            switch (Componente)
            {
                case ComponenteFiltrosParametros.Lista:
                case ComponenteFiltrosParametros.RadioButton:
                    // Without a component type the inner checks cannot apply, so validation of the
                    // component stops after this one message.
                    if(TipoComponente.Int() == 0)
                    {
                        _inconformidades.Add(new RegraInvalida("Tipo do Componente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.TipoComponente)));
                        break;
                    }

                    switch (TipoComponente)
                    {
                        case TipoComponenteFiltrosParametros.BancoDados:
                            if (string.IsNullOrEmpty(ConsultaSQLComponentePersonalizado) || string.IsNullOrWhiteSpace(ConsultaSQLComponentePersonalizado))
                                _inconformidades.Add(new RegraInvalida("Consulta SQL não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.ConsultaSQLComponentePersonalizado)));

                            // ValidaOperacoesSQL returning true is treated as the query containing
                            // one of the listed data-changing words.
                            if (ValidacoesHelper.ValidaOperacoesSQL(ConsultaSQLComponentePersonalizado, false))
                            {
                                _inconformidades.Add(new RegraInvalida("Não é permitido utilizar as palavras Alter, Delete, Drop, Insert, Update e Truncate na consulta SQL.",
                                    ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.ConsultaSQLComponentePersonalizado)));
                            }
                            break;

                        case TipoComponenteFiltrosParametros.Personalizado:
                            // A Personalizado component needs at least one manual item; the error
                            // is keyed to the items grid rather than to a property.
                            if (TAB_FiltrosParametrosPersonalizadosItens == null || TAB_FiltrosParametrosPersonalizadosItens.Count == 0)
                            {
                                _inconformidades.Add(new RegraInvalida("Nenhum item adicionado para o " + (TipoRegistro == TipoRegistroFiltrosParametros.Filtro ? "filtro" : "parâmetro") 
                                    + " personalizado.", "gridFiltrosParametrosItens"));
                                break;
                            }
                            break;
                    }
                    break;
            }
        }

        /// <summary>
        /// Looks for another record with the same Descricao or Nome in the same scope, leaving out
        /// the record itself by Cod.
        /// </summary>
        private void ValidarRegistroDuplicado()
        {
            var consulta = _db.TAB_FiltrosParametrosPersonalizados.Where(c => c.Cod != Cod);

            // Dashboard records are compared only within the same indicator; all other records
            // only within the same report version with Origem GeradorRelatorios. Stored rows with
            // an empty Descricao never count as duplicates.
            if (Origem.Equals(OrigemFiltrosParametros.IndicadoresDashboards))
                consulta = consulta.Where(x => (!string.IsNullOrEmpty(x.Descricao)) && (x.Descricao.Equals(Descricao) || x.Nome.Equals(Nome)) && (x.CodIndicadoresNewDashboards == CodIndicadoresNewDashboards && x.Origem == OrigemFiltrosParametros.IndicadoresDashboards));
            else
                consulta = consulta.Where(x => (!string.IsNullOrEmpty(x.Descricao)) && (x.Descricao.Equals(Descricao) || x.Nome.Equals(Nome)) && (x.CodGeradorRelatoriosVersoes == CodGeradorRelatoriosVersoes && x.Origem == OrigemFiltrosParametros.GeradorRelatorios));

            if (consulta.Any())
            {
                _inconformidades.Add(new RegraInvalida((TipoRegistro == TipoRegistroFiltrosParametros.Filtro ? "Filtro" : "Parâmetro") + " já cadastrado com esta descrição ou nome.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Descricao)));
                // This second entry has no message; it only marks the Nome field as well as
                // Descricao.
                _inconformidades.Add(new RegraInvalida(string.Empty, ReflectionHelper.RecuperaNomeDaPropriedade<TAB_FiltrosParametrosPersonalizados>(x => x.Nome)));
            }
        }

        /// <summary>
        /// Hands every item of this record to _db for removal; the null guard covers instances
        /// whose collection was never set.
        /// </summary>
        private void RemoveRegistrosEstrangeiros()
        {
            if(TAB_FiltrosParametrosPersonalizadosItens != null)
                _db.TAB_FiltrosParametrosPersonalizadosItens.RemoveRange(TAB_FiltrosParametrosPersonalizadosItens);
        }

        private void ValidaStatusVersao()
        {
            // When there is no version link, no row matches, status stays null and no error is
            // added.
            var status = _db.TAB_GeradorRelatoriosVersoes.FirstOrDefault(x => x.Cod == CodGeradorRelatoriosVersoes)?.Status;
            if (status == StatusVersaoGeradorRelatorios.Inativo || status == StatusVersaoGeradorRelatorios.Producao)
            {
                // The enum's description text is used in the message shown to the user.
                string descricao = EnumHelper.RetornaDescricaoDoEnumerado(status, true);
                _inconformidades.Add(new RegraInvalida("Não é possível adicionar/alterar/remover filtros/parâmetros a uma versão no status [" + descricao + "].", "gridFiltrosParametros"));
            }
        }

        #endregion

        #region propriedades

        public int Cod { get; set; }
        public int? CodGeradorRelatoriosVersoes { get; set; }
        public int? CodIndicadoresNewDashboards { get; set; }
        public int? CodUsuarios { get; set; }
        public ComponenteFiltrosParametros Componente { get; set; }
        public string ConsultaSQLComponentePersonalizado { get; set; }
        public string Descricao { get; set; }
        public bool PermiteMultiplaSelecaoItens { get; set; }
        /// <summary>
        /// Stored with no spaces; its prefix ("$" or "#") and its "()" suffix are checked against
        /// TipoRegistro and TipoParametro.
        /// </summary>
        public string Nome { get; set; }
        public string ConsultaSQLParametro { get; set; }
        public bool Opcional { get; set; }
        public bool Obrigatorio { get; set; }
        public OperacaoFiltrosParametros? Operacao { get; set; }
        public int Ordem { get; set; }
        public TipoCampoFiltrosParametros? TipoCampo { get; set; }
        public TipoComponenteFiltrosParametros? TipoComponente { get; set; }
        public TipoParametroFiltrosParametros? TipoParametro { get; set; }
        /// <summary>
        /// Decides whether Descricao and Componente are required, and whether a report parameter
        /// needs ConsultaSQLParametro.
        /// </summary>
        public SolicitarParametroEmTela SolicitarParametroEmTela { get; set; }
        public TipoRegistroFiltrosParametros TipoRegistro { get; set; }
        /// <summary>
        /// Selects which scope the duplicate check uses: the dashboard indicator or the report
        /// version.
        /// </summary>
        public OrigemFiltrosParametros Origem { get; set; }
        public bool? CarregarInscricoesCliente { get; set; }
        public bool? CarregarGrupoEconomicoCliente { get; set; }

        public virtual TAB_GeradorRelatoriosVersoes TAB_GeradorRelatoriosVersoes { get; set; }
        public virtual TAB_IndicadoresNewDashboards TAB_IndicadoresNewDashboards { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        /// <summary>
        /// Manual items for a Personalizado list; AjustaCampos and ValidarAoExcluir may hand them
        /// to _db for removal.
        /// </summary>
        public virtual ICollection<TAB_FiltrosParametrosPersonalizadosItens> TAB_FiltrosParametrosPersonalizadosItens { get; set; }
        public virtual ICollection<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros> TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros { get; set; }

        #endregion
    }
}
