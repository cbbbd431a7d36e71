/*
 * Updates stored credit-balance rows in three ways: it replaces the used amounts, adds to them, or
 * copies them from an MV_SaldosCreditos model. Each method finds the row by key through _db and
 * throws RegraDeNegocioException if it is absent. It then sets the amounts and the changing user
 * and timestamp, calls Validar in edit mode, marks the entry Modified, and calls SaveChanges only
 * when persiste is true. With persiste false the changes stay pending in the context until the
 * caller saves it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;
using Evvavex.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos
{
    public class AtualizaSaldosCreditos
    {
        DataBaseEntities _db;

        /// <summary>
        /// A context passed in is reused, so several updates can share one unit of work and be
        /// committed by a single SaveChanges. Without one, the class creates its own context.
        /// </summary>
        public AtualizaSaldosCreditos(DataBaseEntities db = null)
        {
            if (db is null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        public TAB_EFDContribuicoesSaldosCreditos AtualizaValorCredito(int codigo
                                                                     , decimal valorCreditoDisponivel
                                                                     , decimal valorCreditoDescontado
                                                                     , bool persiste = false)
        {
            try
            {
                var saldoCredito = new TAB_EFDContribuicoesSaldosCreditos();
                TipoDeValidacao TipoDeValidacao;
                TipoDeValidacao = TipoDeValidacao.Editar;

                saldoCredito = _db.TAB_EFDContribuicoesSaldosCreditos.Find(codigo);

                if (saldoCredito is null)
                    throw new RegraDeNegocioException("Registro referente ao Saldo de Crédito não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                // Guarda o valor de credito usado para não precisar reanalisar outros creditos nas pesquisas de disponibilidade dos creditos
                saldoCredito.ValorCreditoUsadoAnterior = saldoCredito.ValorCreditoUsado;

                // Replace semantics: ValorCredito takes the new available amount, and both used
                // fields take the discounted amount. Whatever was stored before is discarded,
                // apart from the snapshot taken just above. That snapshot must be taken before
                // this overwrite, or it would record the new value.
                saldoCredito.ValorCredito = valorCreditoDisponivel;
                saldoCredito.ValorUsado = valorCreditoDescontado;
                saldoCredito.ValorCreditoUsado = valorCreditoDescontado;

                // Every update stamps the session user's Cod and the current date-time obtained
                // through FormatHelper.DataHora and ConversorHelper.Date, so _db.SessionUser must
                // be set on the context.
                saldoCredito.CodUsuariosAlteracao = _db.SessionUser.Cod;
                saldoCredito.DataAlteracao = ConversorHelper.Date(FormatHelper.DataHora());

                // Validation runs after all fields are assigned, so it checks the new values, and
                // it runs before the entry is marked Modified and before any save.
                saldoCredito.Validar(TipoDeValidacao, _db);

                _db.Entry(saldoCredito).State = EntityState.Modified;

                if (persiste)
                    _db.SaveChanges();

                return saldoCredito;
            }
            catch (RegraDeNegocioException e)
            {
                // Only RegraDeNegocioException is caught, and it is rethrown as a new one with the
                // same message and the original as inner exception. Any other exception propagates
                // unchanged.
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Accumulating variant. ValorCreditoUsado always grows by the discounted amount, while
        /// ValorUsado is replaced unless somarValorUsado is true. Example: stored ValorCreditoUsado
        /// 40, ValorUsado 10 and discount 15 give Anterior 40, ValorCreditoUsado 55 and ValorUsado
        /// 15, or ValorUsado 25 when somarValorUsado is true.
        /// </summary>
        public TAB_EFDContribuicoesSaldosCreditos AtualizaValorCreditoEFD(int codigo
                                                                     , decimal valorCreditoDescontado
                                                                     , bool persiste = false
                                                                     , bool somarValorUsado = false)
        {
            try
            {
                var saldoCredito = new TAB_EFDContribuicoesSaldosCreditos();
                TipoDeValidacao TipoDeValidacao;
                TipoDeValidacao = TipoDeValidacao.Editar;

                saldoCredito = _db.TAB_EFDContribuicoesSaldosCreditos.Find(codigo);

                if (saldoCredito is null)
                    throw new RegraDeNegocioException("Registro referente ao Saldo de Crédito não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                // Guarda o valor de credito usado para não precisar reanalisar outros creditos nas pesquisas de disponibilidade dos creditos
                saldoCredito.ValorCreditoUsadoAnterior = saldoCredito.ValorCreditoUsado;
                saldoCredito.ValorUsado = somarValorUsado ? valorCreditoDescontado + saldoCredito.ValorUsado : valorCreditoDescontado;
                saldoCredito.ValorCreditoUsado = saldoCredito.ValorCreditoUsado + valorCreditoDescontado;

                saldoCredito.CodUsuariosAlteracao = _db.SessionUser.Cod;
                saldoCredito.DataAlteracao = ConversorHelper.Date(FormatHelper.DataHora());

                saldoCredito.Validar(TipoDeValidacao, _db);

                _db.Entry(saldoCredito).State = EntityState.Modified;

                if (persiste)
                    _db.SaveChanges();

                return saldoCredito;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }

        /// <summary>
        /// Altera os status do registro para identificar que o mesmo foi utilizado em um periodo/apuração
        /// </summary>
        /// <param name="credito"> Entidade deve conter as chaves primarias para efetuar a alteração e os valores de Valor Usado e Valor Credito Usado</param>
        /// <param name="persiste">Caso true persiste as alterações </param>
        public TAB_EFDContribuicoesSaldosCreditos AtualizaValorCredito(MV_SaldosCreditos credito, bool persiste = false)
        {
            try
            {
                var saldoCredito = new TAB_EFDContribuicoesSaldosCreditos();
                TipoDeValidacao TipoDeValidacao;
                TipoDeValidacao = TipoDeValidacao.Editar;

                saldoCredito = _db.TAB_EFDContribuicoesSaldosCreditos.Find(credito.Cod);

                if (saldoCredito is null)
                    throw new RegraDeNegocioException("Registro referente ao Saldo de Crédito não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                // Copies all three used-amount fields exactly as given, including
                // ValorCreditoUsadoAnterior, so the caller supplies the snapshot instead of it
                // being taken from the stored value. A null credito fails at the Find call with an
                // exception that is not caught here.
                saldoCredito.ValorUsado = credito.ValorUsado;
                saldoCredito.ValorCreditoUsado = credito.ValorCreditoUsado;
                saldoCredito.ValorCreditoUsadoAnterior = credito.ValorCreditoUsadoAnterior;

                saldoCredito.CodUsuariosAlteracao = _db.SessionUser.Cod;
                saldoCredito.DataAlteracao = ConversorHelper.Date(FormatHelper.DataHora());

                saldoCredito.Validar(TipoDeValidacao, _db);

                _db.Entry(saldoCredito).State = EntityState.Modified;

                if (persiste)
                    _db.SaveChanges();

                return saldoCredito;
            }
            catch (RegraDeNegocioException e)
            {
                throw new RegraDeNegocioException(e.Message, e);
            }
        }
    }
}
