/*
 * Links a sending routine to a natureza de operação through their two codes. Validar stores the
 * validation type and context and calls the inherited Validar(), without writing an audit entry.
 * Cancelling is refused with a RegraDeNegocioException, while inclusion, update and deletion add
 * no checks.
 */
using System.ComponentModel.DataAnnotations.Schema;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_RotinasAutomaticasEnvioMensagensNaturezasOperacoes : EntidadeRN, IEntidade
    {
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            AjustarCampos();
            ValidarRegistroDuplicado();
        }        

        protected override void ValidarAoAtualizar()
        {
            AjustarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
            // Every cancel request for this entity ends in this exception.
            throw new RegraDeNegocioException("Método cancelar não implementado.");
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustarCampos()
        {
        }

        private void ValidarRegistroDuplicado()
        {
        }

        public int Cod { get; set; }

        public int CodNaturezasOperacoes { get; set; }

        /// <summary>
        /// This key is nullable, unlike the routine key on the De-Para rows, so a link row can
        /// exist without a routine.
        /// </summary>
        public int? CodRotinasAutomaticasEnvioMensagens { get; set; }

        public virtual TAB_NaturezaOperacao TAB_NaturezaOperacao { get; set; }

        public virtual TAB_RotinasAutomaticasEnvioMensagens TAB_RotinasAutomaticasEnvioMensagens { get; set; }
    }
}
