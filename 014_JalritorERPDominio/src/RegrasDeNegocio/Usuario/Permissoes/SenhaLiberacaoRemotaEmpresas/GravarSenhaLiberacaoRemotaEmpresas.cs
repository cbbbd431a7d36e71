/*
 * Replaces a user permission's remote-release company list. It first marks the old rows for
 * deletion through ExcluirSenhaLiberacaoRemotaEmpresas on the same context, then adds one new row
 * per company code when remote release is allowed. The deletion and inserts are saved together
 * only when persisteEntidade is true; otherwise they stay pending for the caller.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario.Permissoes.SenhaLiberacaoRemotaEmpresas
{
    public class GravarSenhaLiberacaoRemotaEmpresas
    {
        private DataBaseEntities _db;
        public GravarSenhaLiberacaoRemotaEmpresas(DataBaseEntities db = null)
        {
            if (db == null) _db = new DataBaseEntities();
            else _db = db;
        }

        public void Gravar(ref TAB_UsuariosPermissoes usuarioPermissao, List<int> codEmpresas, bool persisteEntidade)
        {
            try
            {
                //Removendo antigos registros, para não duplicar ao gravar
                new ExcluirSenhaLiberacaoRemotaEmpresas(_db).Excluir(usuarioPermissao.Cod, false);

                // If the flag is false or null, only the deletion takes effect, leaving the
                // permission with no companies.
                if (usuarioPermissao.PermiteRealizarLiberacaoRemota == true)
                {
                    foreach (var codEmpresa in codEmpresas)
                    {
                        var senhaLiberacaoRemota = new TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas();
                        senhaLiberacaoRemota.CodEmpresas = codEmpresa;
                        senhaLiberacaoRemota.CodUsuariosPermissoes = usuarioPermissao.Cod;
                        senhaLiberacaoRemota.Validar(TipoDeValidacao.Inserir, _db);
                        // New rows are attached through the permission's navigation collection
                        // rather than the table set.
                        usuarioPermissao.TAB_UsuariosPermissoesSenhaLiberacaoRemotaEmpresas.Add(senhaLiberacaoRemota);
                    }
                }

                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
           
        }
    }
}
