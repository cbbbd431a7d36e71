/*
 * Deletes one message-sending configuration by its key, together with its template mapping rows,
 * in a single save. A missing key raises a business-rule exception. The entity's own exclusion
 * validation runs before anything is removed. Nothing is deleted if either check throws.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesEnvioMensagem
{
    public class ExcluirConfiguracaoEnvioMensagem
    {
        private DataBaseEntities db;

        public ExcluirConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            var entidadeExcluir = db.TAB_ConfiguradorEnvioMensagem.Find(cod);
            if (entidadeExcluir == null)
                throw new RegraDeNegocioException("Configuração para envio de mensagem não encontrada.");

            entidadeExcluir.Validar(TipoDeValidacao.Exclusao, db);

            // ToList takes a snapshot of the related mapping rows before removing them. The
            // mapping rows and the configuration are then deleted by the same SaveChanges call.
            db.TAB_ConfiguradorEnvioMensagemDeParaTemplate.RemoveRange(entidadeExcluir.TAB_ConfiguradorEnvioMensagemDeParaTemplate.ToList());
            db.TAB_ConfiguradorEnvioMensagem.Remove(entidadeExcluir);
            db.SaveChanges();
        }
    }
}
