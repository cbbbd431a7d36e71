/*
 * Input model for saving a card-reconciler routine: schedule, failure-notice settings, reconciler
 * credentials and filters. Gravar copies it field by field onto the stored record.
 */
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.ConciliadorasCartoes.Entidades
{
    public sealed class RotinasAutomaticasConciliadoraCartoes
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string ExpressaoCrontab { get; set; }
        public bool NaoEnviarAvisoFalha { get; set; }
        public bool EnviarEmailFalha { get; set; }
        public bool EnviarMensagemFalha { get; set; }
        public int? CodUsuariosMensagemFalha { get; set; }
        public string EmailFalha { get; set; }
        public ConciliadoraCartao ConciliadoraCartao { get; set; }
        public string ChaveAcesso { get; set; }
        public string ChaveSecreta { get; set; }
        public string CodigoIdentificador { get; set; }
        /// <summary>
        /// Joined into a comma-separated string on save, so [1, 5, 9] becomes "1,5,9". An empty
        /// list gives an empty string, and a null list makes String.Join throw.
        /// </summary>
        public List<int> CodEmpresas { get; set; }
        public List<int> CodBandeirasCartao { get; set; }
        public DateTime? DataBase { get; set; }
        public bool BaixarTitulosAutomaticamente { get; set; }
        public OrigemRotinasAutomaticasConciliadoras? Origem { get; set; }
    }
}
