using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDContribuicoes.SaldosCreditos
{
    /// <summary>
    /// Classe que grava os registros do cadastro de saldos e créditos
    /// </summary>
    public class GravarSaldosCreditos
    {
        /// <summary>
        /// Objeto que representa uma instância da Classe de conexão com o banco de dados
        /// </summary>
        private DataBaseEntities _db;


        #region Construtor
        /// <summary>
        /// Construtor padrão da classe
        /// </summary>
        /// <param name="db">Contexto do banco de dados, se não informado um novo contexto irá ser criado</param>
        public GravarSaldosCreditos(DataBaseEntities db = null)
        {
            
            if (db == null)
            {
                _db = new DataBaseEntities();
                
            }
            else
                _db = db;
        }
        #endregion

        /// <summary>
        /// Método para cadastrar o Saldo de Crédito
        /// </summary>
        public TAB_EFDContribuicoesSaldosCreditos Gravar(MV_SaldosCreditos saldo, bool persisteEntidade)
        {
          
            try
            {
                TAB_EFDContribuicoesSaldosCreditos table = new TAB_EFDContribuicoesSaldosCreditos();
                Util.TipoDeValidacao tipoValidacao = Util.TipoDeValidacao.Novo;

                // On edit the existing row is loaded by Cod and updated. Otherwise a new entity is
                // filled and added.
                if (saldo.Edit)
                {
                    table = _db.TAB_EFDContribuicoesSaldosCreditos.Find(saldo.Cod);

                    if (table == null)
                        throw new RegraDeNegocioException("Registro referente ao Saldo de Crédito não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    tipoValidacao = Util.TipoDeValidacao.Atualizar;
                }

               
                table.CodEmpresasMatriz = saldo.CodEmpresasMatriz;
                table.AnoMes = saldo.AnoMes;
                table.Tipo = saldo.Tipo;
                table.CodigoCredito = saldo.CodigoCredito;
                table.ValorCredito = saldo.ValorCredito;

                // Only on edit, the used value read from the database is kept before being
                // overwritten below. For example, stored 100 and new 150 leave Anterior 100 and
                // Usado 150.
                if (saldo.Edit)
                    table.ValorCreditoUsadoAnterior = table.ValorCreditoUsado; // pega o valor de antes da alteração 
                
                    table.ValorCreditoUsado = saldo.ValorCreditoUsado;
                // Every save stamps the session user and the current date, on both insert and
                // update.
                table.CodUsuariosAlteracao = _db.SessionUser.Cod;
                table.DataAlteracao = Evvavex.Util.ConversorHelper.Date(Evvavex.Util.FormatHelper.DataHora(Evvavex.Util.FormatHelper.FormatHoraMinuto.Date));
                table.GeradoPelaApuracao = saldo.GeradoPelaApuracao;
                // Validation runs after every field is set, so the rules see the final values. The
                // validation type tells new from update.
                table.Validar(tipoValidacao, _db);

                

                // Setting Modified marks every property as changed, so the update writes all
                // columns. It also does not depend on change detection, which the batch overload
                // turns off.
                if (saldo.Edit)
                    _db.Entry(table).State = EntityState.Modified;
                else
                    _db.TAB_EFDContribuicoesSaldosCreditos.Add(table);

                if (persisteEntidade)
                     _db.SaveChanges();

                return table;
            }
            catch (RegraDeNegocioException erro)
            {
                throw new RegraDeNegocioException(erro.Message, erro);
            }
        }

        /// <summary>
        /// Método para cadastrar o Saldo de Crédito em massa
        /// </summary>
        public void Gravar( List<MV_SaldosCreditos> saldos, bool persiste = true)
        {
            try
            {
                // Change detection is off during the loop so each Find/Add does not rescan all
                // tracked entities. The finally block restores it even when an item fails.
                _db.Configuration.AutoDetectChangesEnabled = false;

                foreach (var item in saldos)
                {
                    // Items are saved together by the single SaveChanges below. A rule failure on
                    // any item aborts before anything is committed.
                    Gravar(item, false);
                }
                if (persiste)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException erro)
            {
                throw new RegraDeNegocioException(erro.Message, erro);
            }
            finally
            {
                _db.Configuration.AutoDetectChangesEnabled = true;
            }
        }
    }
}
