/*
 * Holds the display parameters for each write-off status: an icon's CSS classes, a command name
 * and a description. Most descriptions come from the Status enum through EnumHelper. The fields
 * are set when the object is built, so each instance has its own mutable copies.
 * QuantidadeBaixadaDiferente is built fresh on every read from the text set by
 * asParametroPersonalizado, so that setter has to be called first.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire.Tarefas;
using Jalritor.Util.UI.Mensagens.Exception;
using AtualizacaoDataBase.Enumerados;
using Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex;
using System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos
{
    public class StatusPersonalizados
    {
        private string _parametroPersonalizado;

        /// <summary>
        /// Returns this for chaining, e.g.
        /// asParametroPersonalizado("10").QuantidadeBaixadaDiferente gives a description ending in
        /// ": 10".
        /// </summary>
        public StatusPersonalizados asParametroPersonalizado(string parametro)
        {
            _parametroPersonalizado=parametro;

            return this;
        }

        /// <summary>
        /// If the parameter was never set, it is null and interpolates as empty, so the text ends
        /// after the colon.
        /// </summary>
        public ParametrosStatus QuantidadeBaixadaDiferente 
        {
            get => new ParametrosStatus
            {
                Icone = "fa-regular fa-triangle-exclamation",
                CommandName = "",
                Descricao = $"Quantidade baixada diferente do romaneio: {_parametroPersonalizado}"
            };
        }
        /// <summary>
        /// CommandName is the command paired with the status, and it is empty for Cancelado and
        /// QuantidadeBaixadaDiferente.
        /// </summary>
        public ParametrosStatus SemRegistro = new ParametrosStatus
            {
                Icone = "fas fa-sync-alt",
                CommandName = "BaixarCreditosRoyealties",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.SemRegistro, true)
            };
        /// <summary>
        /// This shares the SemRegistro description and differs from SemRegistro only in the
        /// command.
        /// </summary>
        public ParametrosStatus NaoRegistrado = new ParametrosStatus
            {
                Icone = "fas fa-sync-alt",
                CommandName = "VerificaStatusBaixaCreditosRoyalties",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.SemRegistro, true)
            };
        public ParametrosStatus ProcessandoRegistro = new ParametrosStatus
            {
                Icone = "fas fa-sync-alt",
                CommandName = "VerificaStatusBaixaCreditosRoyalties",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.ProcessandoRegistro, true)
            };
        public ParametrosStatus ConfirmadoRegistro = new ParametrosStatus
            {
                Icone = "fa-regular fa-check",
                CommandName = "VerificaStatusBaixaCreditosRoyalties",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.ConfirmadoRegistro, true)
            };
        public ParametrosStatus ProcessandoCancelamento = new ParametrosStatus
            {
                Icone = "fa-regular fa-cloud-arrow-up",
                CommandName = "VerificaStatusBaixaCreditosRoyalties",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.ProcessandoCancelamento, true)
            };
        public ParametrosStatus Cancelado = new ParametrosStatus
            {
                Icone = "fa-regular fa-ban",
                CommandName = "",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.Cancelado, true)
            };
        public ParametrosStatus Rejeitado = new ParametrosStatus
            {
                Icone = "fa-regular fa-ban",
                CommandName = "VerificaStatusBaixaCreditosRoyalties",
                Descricao = EnumHelper.RetornaDescricaoDoEnumerado(Status.Rejeitado, true)
            };
        /// <summary>
        /// This uses fixed text instead of an enum description.
        /// </summary>
        public ParametrosStatus StatusDesatualizado = new ParametrosStatus
            {
                Icone = "fas fa-sync-alt",
                CommandName = "CancelaBaixaCreditosRoyaltiesRomaneio",
                Descricao = "Status desatualizado. Clique aqui para atualizar."
            };        
    }

    /// <summary>
    /// Plain public fields with no validation, and any of them can be null.
    /// </summary>
    public class ParametrosStatus
    {
        public string Icone;
        public string Descricao;
        public string CommandName;
    }
}
