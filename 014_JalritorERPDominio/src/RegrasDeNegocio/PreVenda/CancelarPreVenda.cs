// Cancels a pre-sale and notes it.
using System;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda.Interacoes.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PreVenda
{
    public class CancelarPreVenda
    {
        private DataBaseEntities _db;

        public CancelarPreVenda(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// A finalised pre-sale (status 1) or one already cancelled is refused. Otherwise the
        /// pre-sale takes the given situation, reason and reason code (a code of 0 keeps the stored
        /// one), is stamped with the session user and now, and gets a note with
        /// TextoInteracaoPreVenda when given; all in one SaveChanges when persisteEntidade is set.
        /// </summary>
        public TAB_PreVenda Cancelar(MV_PreVenda mvPreVenda, bool persisteEntidade)
        {
            var preVenda = _db.TAB_PreVenda.Find(mvPreVenda.Cod);
            if (preVenda == null)
                throw new RegraDeNegocioException("Pré-venda não foi encontrada, não foi possível realizar o cancelamento.");
            if (preVenda.Status.GetValueOrDefault() == 1)
                throw new RegraDeNegocioException("Não é possível cancelar uma pré-venda finalizada.");
            if (preVenda.Situacao == "C")
                throw new RegraDeNegocioException("Pré-venda já está cancelada.");

            int codUsuario = _db.SessionUser.Cod;

            preVenda.Situacao = mvPreVenda.Situacao;
            preVenda.MotivoCancelamento = mvPreVenda.MotivoCancelamento;
            if (mvPreVenda.CodMotivoCancelamento > 0)
                preVenda.CodMotivoCancelamento = mvPreVenda.CodMotivoCancelamento;
            preVenda.DataUltimaAlteracao = DateTime.Now;
            preVenda.CodUsuariosUltimaAlteracao = codUsuario;
            _db.Entry(preVenda).State = System.Data.Entity.EntityState.Modified;

            if (!string.IsNullOrWhiteSpace(mvPreVenda.TextoInteracaoPreVenda))
            {
                new GravarInteracao(_db).Gravar(new MV_PreVendaInteracoes
                {
                    CodPreVenda = preVenda.Cod,
                    CodUsuarios = codUsuario,
                    Data = DateTime.Now,
                    Status = preVenda.Status,
                    Texto = mvPreVenda.TextoInteracaoPreVenda
                }, false);
            }

            if (persisteEntidade)
                _db.SaveChanges();

            return preVenda;
        }
    }
}
