/*
 * Inserts or updates one TAB_NotasDestinadas row from an MV_NotasDestinadas, found by NFeID plus
 * CodEmpresas. Fields are copied, validated for the chosen action, then added to or marked
 * modified in the shared context, which is saved only on request. Callers passing false must call
 * SaveChanges on that same context themselves.
 */
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.NF_e;


namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasDestinadas
{
    public class GravarNotasDestinadas
    {
        DataBaseEntities _db;

        /// <summary>
        /// Without an argument the instance creates its own context; passing one lets several
        /// Gravar calls be committed by a single SaveChanges.
        /// </summary>
        public GravarNotasDestinadas(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_NotasDestinadas Gravar(MV_NotasDestinadas notaDestinada, bool persisteEntidade)
        {
            try
            {
                TipoDeValidacao acao = TipoDeValidacao.Inserir;

                // A match needs both keys, so the same NFeID can be stored once per company; a
                // match switches the action to Alterar.
                TAB_NotasDestinadas destinada = _db.TAB_NotasDestinadas.Where(x => x.NFeID == notaDestinada.NFeID && x.CodEmpresas == notaDestinada.CodEmpresas).FirstOrDefault();

                if(destinada == null)
                    destinada = new TAB_NotasDestinadas();
                else
                    acao = TipoDeValidacao.Alterar;

                destinada.CodEmpresas = notaDestinada.CodEmpresas;
                destinada.Numero = notaDestinada.Numero;
                destinada.DataEmissao = notaDestinada.DataEmissao;
                destinada.ValorTotal = notaDestinada.ValorTotal;
                destinada.NFeID = notaDestinada.NFeID;
                destinada.Emitente = notaDestinada.Emitente;
                destinada.EmitenteCNPJ = notaDestinada.EmitenteCNPJ;
                // A cancelled invoice is stored as "C"; every other status as "N" (active), the
                // situation the received-notes query lists.
                destinada.Situacao = notaDestinada.Situacao == Situacao_NFE.Uso_Cancelado ? "C" : "N";
                // Cancelled notes, and notes whose XML is null, store an empty string instead of
                // the XML.
                destinada.XMLNFe = ((notaDestinada.Situacao != Situacao_NFE.Uso_Cancelado) && (notaDestinada.XMLNFe != null)) ? notaDestinada.XMLNFe : "";

                destinada.Validar(acao, _db);

                // Assigned only after Validar, so validation sees the row's prior StatusDocumento,
                // or the default on a new row.
                destinada.StatusDocumento = notaDestinada.StatusDocumento;

                if (acao == TipoDeValidacao.Alterar)
                    _db.Entry(destinada).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_NotasDestinadas.Add(destinada);

                if (persisteEntidade)
                    _db.SaveChanges();

                return destinada;
            }
            catch (RegraDeNegocioException rne)
            {
                // Business-rule failures are rethrown wrapped with the same message; other
                // exceptions pass through untouched.
                throw new RegraDeNegocioException(rne.Message, rne);
            }
        }
    }
}
