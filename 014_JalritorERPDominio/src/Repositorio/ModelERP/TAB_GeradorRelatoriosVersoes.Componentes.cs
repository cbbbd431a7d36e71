// Rules of TAB_GeradorRelatoriosVersoes (a version of a user-defined report) that GravarVersoes and
// CopiarVersao run before saving one.
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_GeradorRelatoriosVersoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            base.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        private void AjustaCampos()
        {
            // A version kept pending for its user (CopiarVersao passes 0) belongs to no report yet.
            if (ConversorHelper.Int(CodGeradorRelatorios) == 0) CodGeradorRelatorios = null;
            // A version given no status (a copy) starts in editing.
            if ((int)Status == 0) Status = StatusVersaoGeradorRelatorios.Edicao;
        }

        private void ValidarCampos()
        {
            if (Versao <= 0) _inconformidades.Add(new RegraInvalida("Número da versão deve ser maior que 0.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosVersoes>(x => x.Versao)));
            if (CodUsuariosCriacao == 0) _inconformidades.Add(new RegraInvalida("Usuário de criação da versão não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_GeradorRelatoriosVersoes>(x => x.CodUsuariosCriacao)));
        }
    }
}
