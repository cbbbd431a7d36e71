/*
 * Creates a new ICMS adjustment document row from an MV_ApuracaoICMSAjustesDocumentos model. The
 * fields are copied onto a fresh TAB_ICMApuracaoAjustesDocumentos, which is validated for creation
 * against the context, then added and optionally saved. The method returns the tracked instance,
 * so a caller that passes PersisteEntidade false can still save it later through the same context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System.Data.Entity;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.ApuracaoICMS
{
    public class GravarApuracaoICMSAjustesDocumentos
    {
        private DataBaseEntities _db;

        public GravarApuracaoICMSAjustesDocumentos(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// With PersisteEntidade false the new row stays pending, which lets several writes be
        /// committed together by one later SaveChanges.
        /// </summary>
        public TAB_ICMApuracaoAjustesDocumentos Gravar(MV_ApuracaoICMSAjustesDocumentos apuracaoAjusteDocumentos, bool PersisteEntidade)
        {
            try
            {
                var rEntity = new TAB_ICMApuracaoAjustesDocumentos();

                rEntity.TAB_ICMApuracaoAjustes = apuracaoAjusteDocumentos.TAB_ICMApuracaoAjustes;
                rEntity.ValorAjuste = apuracaoAjusteDocumentos.ValorAjuste;

                rEntity.NumeroDocumento = apuracaoAjusteDocumentos.NumeroDocumento;
                rEntity.ChaveDocumento = apuracaoAjusteDocumentos.ChaveDocumento;
                rEntity.CodigoItem = apuracaoAjusteDocumentos.CodigoItem;
                rEntity.CodigoModelo = apuracaoAjusteDocumentos.CodigoModelo;
                rEntity.Serie = apuracaoAjusteDocumentos.Serie;
                rEntity.CodigoParticipante = apuracaoAjusteDocumentos.CodigoParticipante;
                rEntity.DataEmissao = apuracaoAjusteDocumentos.DataEmissao;
                rEntity.CodICMApuracaoAjuste = apuracaoAjusteDocumentos.CodICMApuracaoAjuste;

                // Validation runs before Add, so a rejected row never enters the context.
                rEntity.Validar(TipoDeValidacao.Criar, _db);

                _db.TAB_ICMApuracaoAjustesDocumentos.Add(rEntity);
                if (PersisteEntidade)
                    _db.SaveChanges();

                return rEntity;
            }
            catch (RegraDeNegocioException ex)
            {
                // A business-rule failure is rethrown as a new RegraDeNegocioException that keeps
                // the same message and carries the original as its inner exception; any other
                // exception passes through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
