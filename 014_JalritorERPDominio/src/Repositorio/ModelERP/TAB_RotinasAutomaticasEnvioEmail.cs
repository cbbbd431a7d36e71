#pragma warning disable CS0809

using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Queued e-mail record; the message data is carried as JSON in JsonEmail.
    /// </summary>
    public class TAB_RotinasAutomaticasEnvioEmail : EntidadeRN, IEntidade
    {
        public int Cod { get; set; }
        public string JsonEmail { get; set; }
        public TipoRotinasAutomaticasEnvioEmail Tipo { get; set; }
        public int? CodigoControle { get; set; }        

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
        }

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }

        private void AjustarCampos()
        {
            // Zero is treated as no control code and stored as null.
            if (CodigoControle == 0)
                CodigoControle = null;
        }

        private void ValidarCampos()
        {
            // JSON that holds only whitespace counts as missing.
            if (string.IsNullOrWhiteSpace(JsonEmail))
                _inconformidades.Add(new RegraInvalida("Json contendo os dados para envio de e-mails não informado.", nameof(JsonEmail)));
        }   
        
    }
}
