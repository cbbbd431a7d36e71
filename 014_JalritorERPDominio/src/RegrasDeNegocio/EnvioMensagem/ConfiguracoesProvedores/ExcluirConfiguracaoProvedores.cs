/*
 * Deletes one provider configuration by key. A missing key raises a business-rule exception, and
 * the exclusion validation runs before anything is removed.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem.ConfiguracoesProvedores
{
    public class ExcluirConfiguracaoProvedores
    {
        private DataBaseEntities _db;

        public ExcluirConfiguracaoProvedores(DataBaseEntities db = null)
        {
            _db = db != null ? db : new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            var entidadeExcluir = _db.TAB_ConfiguradorProvedores.Find(cod);
            if (entidadeExcluir == null)
                throw new RegraDeNegocioException("Configuração de provedor não encontrada.");

            // If Validar throws, the entity is not removed and SaveChanges is never reached.
            entidadeExcluir.Validar(TipoDeValidacao.Exclusao, _db);

            _db.TAB_ConfiguradorProvedores.Remove(entidadeExcluir);
            _db.SaveChanges();
        }
    }
}
