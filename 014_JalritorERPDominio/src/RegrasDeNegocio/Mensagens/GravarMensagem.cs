/*
 * Writes message rows. Gravar copies an MV_Mensagem into a new TAB_Mensagens, validates it and
 * adds it to the context. The update methods load a row through PesquisarMensagem on the same
 * context and change its mailbox or read state. Callers decide whether each change commits at
 * once, while the list overload saves everything with one SaveChanges.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Mensagens
{
    public class GravarMensagem
    {
        DataBaseEntities db;
        public GravarMensagem( DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// With persisteEntidade false, the row is added to the context but left unsaved for the
        /// caller's own SaveChanges. The returned entity is the tracked instance.
        /// </summary>
        public TAB_Mensagens Gravar(MV_Mensagem mensagem, bool persisteEntidade)
        {
            TAB_Mensagens m = new TAB_Mensagens();

            try
            {

                m.Cod = mensagem.Cod;
                m.CodUsuariosDestinatario = mensagem.CodUsuariosDestinatario;
                m.CodUsuariosRemetente = mensagem.CodUsuariosRemetente;
                m.EmailDestinatarios = mensagem.EmailDestinatarios;
                m.Assunto = mensagem.Assunto;
                m.Texto = mensagem.Texto;
                m.DataEnvio = mensagem.DataEnvio;
                m.Lida = mensagem.Lida;
                m.DataLeitura = mensagem.DataLeitura;
                m.TipoCaixaMensagem = mensagem.TipoCaixaMensagem;

                // Validation runs before Add, so a rejected message never enters the context.
                m.Validar(Util.TipoDeValidacao.Persistir, db);


                db.TAB_Mensagens.Add(m);


                if (persisteEntidade)
                    db.SaveChanges();

                return m;
            }
            catch (RegraDeNegocioException ex)
            {
                // The message is kept and the original exception becomes the inner exception.
                throw new RegraDeNegocioException(ex.Message, ex);
            }

        }

        /// <summary>
        /// Loads the row, which throws if the key is missing, and flags only the mailbox column as
        /// modified.
        /// </summary>
        public void AtualizaTipoCaixaMensagem(int cod, TipoCaixaMensagem tipoCaixaMensagem, bool persiteEntidade = true)
        {
            try
            {
                TAB_Mensagens m = new PesquisarMensagem(db).Pesquisar(cod);

                m.TipoCaixaMensagem = tipoCaixaMensagem;

                db.Entry(m).Property(x => x.TipoCaixaMensagem).IsModified = true;

                if(persiteEntidade)
                    db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// One SaveChanges covers every code. A missing code throws partway through, before
        /// anything is saved.
        /// </summary>
        public void AtualizaTipoCaixaMensagem(List<int> cod, TipoCaixaMensagem tipoCaixaMensagem)
        {
            foreach (int i in cod)
            {
                AtualizaTipoCaixaMensagem( i, tipoCaixaMensagem, false);
            }
            db.SaveChanges();
        }

        /// <summary>
        /// Marks the row read with the current time and commits at once.
        /// </summary>
        public void AtualizaMensagemLida(int cod)
        {
            try
            {
                TAB_Mensagens m = new PesquisarMensagem(db).Pesquisar(cod);

                m.Lida = true;
                m.DataLeitura = DateTime.Now;

                db.Entry(m).Property(x => x.Lida).IsModified = true;

                db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
