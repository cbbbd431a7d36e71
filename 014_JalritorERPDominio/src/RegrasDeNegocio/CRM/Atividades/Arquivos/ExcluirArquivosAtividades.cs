/*
 * Deletes activity file records and their files on disk. The single-record Excluir finds the row
 * by key, works out its folder, validates and removes the row, and deletes the disk file only
 * after the removal is saved. The other Excluir selects all rows of one activity, or of one user
 * when the activity code is not positive, and runs the single-record delete on each.
 */
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Arquivos
{
    public class ExcluirArquivosAtividades
    {
        private DataBaseEntities _db;

        public ExcluirArquivosAtividades(DataBaseEntities db)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public void Excluir(int codAtividadesArquivo, bool persisteEntidade)
        {
            var arquivo = _db.crm_TAB_AtividadesArquivos.Find(codAtividadesArquivo);
            // A missing key stops here with a business-rule exception, before anything is removed.
            if (arquivo == null)
                throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            PathCliente pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);

            // The folder is read while the row is still loaded. A positive CodAtividades picks the
            // activity folder; otherwise the user's temporary folder is used.
            string pasta;
            if (arquivo.CodAtividades.GetValueOrDefault() > 0)
                pasta = pathCliente.CRMAtividadesArquivos(arquivo.CodAtividades.GetValueOrDefault()) + @"/";
            else
                pasta = pathCliente.CRMAtividadesArquivosTemp(arquivo.CodUsuarios.GetValueOrDefault()) + @"/";

            arquivo.Validar(Util.TipoDeValidacao.Excluir, _db);
            _db.crm_TAB_AtividadesArquivos.Remove(arquivo);
            // With persisteEntidade false, the removal stays pending in the context and the disk
            // file is kept. The file is only deleted once SaveChanges has succeeded.
            if (persisteEntidade)
            {
                _db.SaveChanges();

                ArquivosHelper.DeletarArquivo(pasta, arquivo.NomeArquivo);
            }
        }

        public void Excluir(int codAtividades, int codUsuarios, bool persisteEntidade)
        {
            var atividadesArquivos = (from arquivo in _db.crm_TAB_AtividadesArquivos
                          select new MV_ArquivosAtividades
                          {
                              Cod = arquivo.Cod,
                              CodUsuarios = arquivo.CodUsuarios ?? 0,
                              CodAtividades = arquivo.CodAtividades ?? 0,
                          });

            var filtros = PredicateBuilder.True<MV_ArquivosAtividades>();
            filtros = codAtividades > 0 ? (filtros.And(x => x.CodAtividades == codAtividades))
                                        : (filtros.And(x => x.CodUsuarios == codUsuarios));
            var atividadesArquivosList = atividadesArquivos.AsExpandable().Where(filtros).ToList();

            // Each row goes through the single-record delete with persistence on, so every row is
            // saved and its file removed one at a time.
            foreach(var atividadesArquivo in atividadesArquivosList)
            {
                Excluir(atividadesArquivo.Cod, true);
            }
        }
    }
}
