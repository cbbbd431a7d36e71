// Rules of TAB_GeradorRelatorios (a user-defined report) that its configuration screen's classes
// (RegrasDeNegocio/GeradorRelatorios/Configuracoes) run before saving or deleting one.
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Versoes;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatorios : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // The owner is the user who creates the report; ExcluirTodos removes a user's own reports by it.
            CodUsuarios = _db.SessionUser.Cod;
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        /// <summary>
        /// Versions (with their filters, SQLs and files) and the operation-nature links go with the
        /// report: the map lets none of them cascade.
        /// </summary>
        protected override void ValidarAoExcluir()
        {
            var versoes = TAB_GeradorRelatoriosVersoes.ToList();
            var excluirVersao = new ExcluirVersao(_db);
            versoes.ForEach(excluirVersao.ExcluiRegistroEstrangeirosVersao);
            _db.TAB_GeradorRelatoriosVersoes.RemoveRange(versoes);
            _db.TAB_NaturezaOperacaoGeradorRelatorios.RemoveRange(TAB_NaturezaOperacaoGeradorRelatorios.ToList());
        }

        private void AjustaCampos()
        {
            if (ConversorHelper.Int(CodMenuSubTipos) == 0) CodMenuSubTipos = null;
        }

        private void ValidarCampos()
        {
            if (string.IsNullOrWhiteSpace(Titulo)) _inconformidades.Add(new RegraInvalida("Título não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.Titulo)));
            if (Finalidade == null) _inconformidades.Add(new RegraInvalida("Finalidade não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.Finalidade)));
            if (CodMenuTipos == 0) _inconformidades.Add(new RegraInvalida("Tipo do menu não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.CodMenuTipos)));
            // A report tied to an existing screen is printed from that screen, so the screen must be named.
            if (Finalidade == GeradorRelatoriosFinalidade.TelaMenuExistente && (TelaMenu == null || TelaMenu == GeradorRelatoriosTelaMenu.Todos))
                _inconformidades.Add(new RegraInvalida("Tela/menu existente não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.TelaMenu)));
            if (PaginasPorFolha <= 0) _inconformidades.Add(new RegraInvalida("Páginas por folha deve ser maior que 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.PaginasPorFolha)));
            if (QuantidadeDeVias <= 0) _inconformidades.Add(new RegraInvalida("Quantidade de vias deve ser maior que 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatorios>(x => x.QuantidadeDeVias)));
        }
    }
}
