/*
 * Creates a folder on PlugSign named after the description of a TipoPasta value and returns the
 * new folder's id. Every failure becomes a RegraDeNegocioException, with a dedicated message when
 * the name already exists.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.PlugSign;
using Jalritor.Integracoes.PlugSign.Pasta;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoPlugSign.Pasta
{
    public class CriarPasta
    {
        private DataBaseEntities _db;

        public CriarPasta(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public int CriarPastaIntegracao(TipoPasta TipoPasta, string Token)
        {
            // Declared outside the try so the catch can name the folder; it stays empty if reading
            // the description failed.
            string descricaoPasta = string.Empty;
            try
            {
                descricaoPasta = Evvavex.Util.EnumHelper.RetornaDescricaoDoEnumerado(TipoPasta, true);
                var pasta = new PlugSign().CriarPasta(descricaoPasta, Token);
                return pasta.IdPasta;
            }
            catch (Exception e)
            {
                // PlugSign's duplicate-name text is matched by substring and turned into a
                // readable message.
                if (e.Message.Contains("The name has already been taken."))
                {
                    throw new RegraDeNegocioException(
                      "Já existe uma pasta para o processo " + descricaoPasta + ".");
                }
                throw new RegraDeNegocioException(e.Message, e.InnerException);
            }
        }
    }
}
