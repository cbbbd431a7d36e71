/*
 * Deletes tag-to-component mappings of message-sending routines, either one row by its own key or
 * every row of a routine. Each method saves on the context it holds. When that context is shared
 * with a caller, anything the caller has pending is saved at the same time.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.DeParaEnvioMensagem
{
    public class ExcluirDePara
    {
        private readonly DataBaseEntities _db;

        public ExcluirDePara(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Excluir(int codEnvioMensagensDePara)
        {
            var enviarMensagemDePara = _db.TAB_RotinasAutomaticasEnvioMensagensDePara.Find(codEnvioMensagensDePara);

            _db.TAB_RotinasAutomaticasEnvioMensagensDePara.Remove(enviarMensagemDePara);

            _db.SaveChanges();
        }

        /// <summary>
        /// Takes the parent routine code, not a mapping code. It loads all matching rows and
        /// removes them with a single SaveChanges.
        /// </summary>
        public void ExcluirRange(int codRotinasAutomaticas)
        {
            List<TAB_RotinasAutomaticasEnvioMensagensDePara> envioMensagemDePara = _db.TAB_RotinasAutomaticasEnvioMensagensDePara.Where(x => x.CodRotinasAutomaticasEnvioMensagens == codRotinasAutomaticas).ToList();

            // When there are no rows, SaveChanges is not called at all.
            if (envioMensagemDePara.Any())
            {
                _db.TAB_RotinasAutomaticasEnvioMensagensDePara.RemoveRange(envioMensagemDePara);
                _db.SaveChanges();
            }
        }
    }
}
