/*
 * View model for the screen that saves a remittance/return integration. Its scalar fields are
 * copied one by one onto the stored entity, and the two code lists drive the company and bank link
 * updates.
 */
using System;
using System.Collections.Generic;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos.Entidades
{
    public class MV_IntegracaoRemessasRetornos
    {
        /// <summary>
        /// Both lists start empty, never null, because the link updaters call Except on them and an
        /// empty list means every existing link is removed.
        /// </summary>
        public MV_IntegracaoRemessasRetornos()
        {
            CodEmpresas = new List<int>();
            CodBancos = new List<int>();
        }

        public int Cod { get; set; }

        public string Descricao { get; set; }

        public RotinasAutomaticasTipoIntegracao TipoIntegracao { get; set; }

        public RotinasAutomaticasFinalidadeIntegracao FinalidadeIntegracao { get; set; }

        public bool FazerBaixaLiquidacaoTitulos { get; set; }

        public string ExpressaoCrontab { get; set; }

        public DateTime DataBase { get; set; }

        public bool NaoEnviarAvisoFalha { get; set; }

        public bool EnviarEmailFalha { get; set; }

        public bool EnviarMensagemFalha { get; set; }

        public int CodUsuariosMensagemFalha { get; set; }

        public string EmailFalha { get; set; }

        public List<int> CodEmpresas { get; set; }

        public List<int> CodBancos { get; set; }
    }
}
