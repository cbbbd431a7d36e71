/*
 * Writes a note's signature rows, one per document. The per-document Gravar loads or builds the
 * row, stamps user and date, validates it and queues it. The per-note Gravar runs that for
 * canhoto, duplicata and receituario and saves once. Business-rule exceptions are rethrown wrapped
 * with their message.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas
{
    public class GravarNotasAssinaturas
    {
        DataBaseEntities _db;

        public GravarNotasAssinaturas(DataBaseEntities db = null) {

            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_NotasAssinaturas Gravar(MV_NotasAssinaturas mvNotasAssinaturas, bool persisteEntidade = true, bool assinaturaMobile = false) {

            try
            {
                //Entidade
                TAB_NotasAssinaturas tabNotasAssinaturas = new TAB_NotasAssinaturas();

                //Obtém a entidade atrelada na nota
                if (mvNotasAssinaturas.CodNotas > 0) {
                    // The note is loaded only for the navigation property. A mobile call with an
                    // unknown note returns null without writing; other calls go on with the
                    // navigation empty.
                    tabNotasAssinaturas.TAB_Notas = _db.TAB_Notas.Find(mvNotasAssinaturas.CodNotas);

                    if (assinaturaMobile && tabNotasAssinaturas.TAB_Notas == null)
                        return null;
                }

                //Tipo de validação
                TipoDeValidacao tipoValidacao = TipoDeValidacao.Incluir;
                // Editing replaces the new entity, dropping the note loaded above, and keeps the
                // stored CodNotas and Documento. Only Assinado and the stamp change.
                if (mvNotasAssinaturas.Cod > 0)
                {
                    tabNotasAssinaturas = _db.TAB_NotasAssinaturas.Find(mvNotasAssinaturas.Cod);

                    if (tabNotasAssinaturas == null)
                        throw new RegraDeNegocioException("Assinatura não encontrada.");

                    tipoValidacao = TipoDeValidacao.Editar;
                }
                else {

                    tabNotasAssinaturas.CodNotas = mvNotasAssinaturas.CodNotas;
                    tabNotasAssinaturas.Documento = mvNotasAssinaturas.Documento;
                }

                //Atualizar o usuário e a data da assinatura caso ela tenha trocado
                AtualizarUsuarioDataAssinatura(tabNotasAssinaturas, mvNotasAssinaturas, assinaturaMobile);

                tabNotasAssinaturas.Assinado = mvNotasAssinaturas.Assinado;


                //Validações
                tabNotasAssinaturas.Validar(tipoValidacao, _db);

                // Marking the entry Modified makes Entity Framework update every column. Without
                // persisteEntidade, the change waits for the caller's SaveChanges.
                if (tipoValidacao == TipoDeValidacao.Editar)
                    _db.Entry(tabNotasAssinaturas).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_NotasAssinaturas.Add(tabNotasAssinaturas);

                if (persisteEntidade)
                    _db.SaveChanges();

                return tabNotasAssinaturas;
            }
            catch (RegraDeNegocioException ex)
            {

                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Example: the stored canhoto is false and duplicata is true, and the call sends both
        /// true. Both rows are edited, but only canhoto is stamped, since its flag changed. A
        /// missing receituario row is inserted.
        /// </summary>
        public void Gravar(MV_Assinaturas mvAssinaturas, bool persisteEntidade = true) {

            try
            {
                //Define a lista dos documentos e o flag de assinado
                List<MV_NotasAssinaturas> lista = new List<MV_NotasAssinaturas>() {
                    new MV_NotasAssinaturas { Documento = NotasAssinaturasDocumento.Canhoto, Assinado = mvAssinaturas.CanhotoAssinado },
                    new MV_NotasAssinaturas { Documento = NotasAssinaturasDocumento.Duplicata, Assinado = mvAssinaturas.DuplicataAssinada },
                    new MV_NotasAssinaturas { Documento = NotasAssinaturasDocumento.Receituario, Assinado = mvAssinaturas.ReceituarioAssinado }};

                //Consulta os documentos atualmente
                List<TAB_NotasAssinaturas> tabNotasAssinaturas = _db.TAB_NotasAssinaturas.Where(ntAss => ntAss.CodNotas == mvAssinaturas.CodNotas).ToList();

                //Gravar as assinaturas dos documentos
                foreach (MV_NotasAssinaturas mvNotasAssinaturas in lista)
                {
                    //Definir a nota
                    mvNotasAssinaturas.CodNotas = mvAssinaturas.CodNotas;

                    //Caso o registro encontrado irá atualizar
                    TAB_NotasAssinaturas tabNotasAssinaturasEncontrado = tabNotasAssinaturas.FirstOrDefault(x => x.Documento == mvNotasAssinaturas.Documento);

                    // Existing rows were read once. The first row with this Documento supplies the
                    // Cod that makes the inner call an edit; with no match, it inserts.
                    if (tabNotasAssinaturasEncontrado != null)
                        mvNotasAssinaturas.Cod = tabNotasAssinaturasEncontrado.Cod;

                    //Gravar
                    this.Gravar(mvNotasAssinaturas, false);
                }

                // The inner calls passed false, so the three documents are saved together here or
                // by the caller.
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {

                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Stamps the active user and the supplied DataAssinatura, or the current local time when
        /// none is supplied. An unchanged flag on a non-mobile call keeps the old stamp.
        /// </summary>
        private void AtualizarUsuarioDataAssinatura(TAB_NotasAssinaturas tabNotasAssinaturas, MV_NotasAssinaturas mvNotasAssinaturas, bool assinaturaMobile) {

            if (tabNotasAssinaturas.Assinado != mvNotasAssinaturas.Assinado || assinaturaMobile)
            {
                tabNotasAssinaturas.CodUsuarios = _db.UsuarioAtivo.Cod;
                tabNotasAssinaturas.DataAssinatura = mvNotasAssinaturas.DataAssinatura ?? DateTime.Now;
            }
        }
    }
}
