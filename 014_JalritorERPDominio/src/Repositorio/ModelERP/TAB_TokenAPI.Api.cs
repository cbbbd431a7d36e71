// Members of TAB_TokenAPI that the Web API reads and writes (the token issue and check, the mobile
// sign-in); the map leaves the columns to EF's conventions (a column of the same name).
using Jalritor.ERP.Dominio.ApiControllers;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Evvavex.Util;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_TokenAPI : EntidadeRN
    {
        /// <summary>
        /// The kind of API the token was issued for.
        /// </summary>
        public TipoAPI TipoAPI { get; set; }

        /// <summary>
        /// Key of the mobile device the token is bound to, and the device's model.
        /// </summary>
        public string Chave { get; set; }
        public string DispositivoVinculado { get; set; }

        /// <summary>
        /// pagina is passed through to the audit record.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, string pagina = "")
        {
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;

            base.Validar();

            Auditoria auditoria = new Auditoria(this._db);
            auditoria.Gravar(this.auditoriaAcao, $"{(this.auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou")} Token API. [{this.Cod}]", "TokenAPI", this.Cod.ToString(), pagina);
        }

        protected override void ValidarAoIncluir()
        {
            this.ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            this.ValidarCampos();
        }

        private void ValidarCampos()
        {
            if (this.CodUsuarios.GetValueOrDefault() <= 0)
                _inconformidades.Add(new RegraInvalida("Usuário do token não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TokenAPI>(x => x.CodUsuarios)));

            if (!System.Enum.IsDefined(typeof(TipoAPI), this.TipoAPI))
                _inconformidades.Add(new RegraInvalida("Tipo de API do token não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_TokenAPI>(x => x.TipoAPI)));
        }
    }
}
