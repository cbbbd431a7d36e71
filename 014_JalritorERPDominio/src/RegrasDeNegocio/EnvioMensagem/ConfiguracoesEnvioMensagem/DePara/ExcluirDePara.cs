/*
 * Deletes one de-para template row by its key and commits at once, using the given context or a
 * new one it creates.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Collections.Generic;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem.DePara
{
    public class ExcluirDePara
    {
        private readonly DataBaseEntities _db;

        public ExcluirDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codConfiguradorEnvioMensagemDePara)
        {
            // If no row has this key, Find returns null and the Remove call that follows fails.
            var tAB_DeParaTemplates = _db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.Find(codConfiguradorEnvioMensagemDePara);
            _db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.Remove(tAB_DeParaTemplates);
            _db.SaveChanges();
        }
    }
}
