using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio
{
    /// <summary>
    /// Base of the entities that validate themselves before they are saved. The entity sets
    /// _tipoDeValidacao and _db, then calls Validar(), which runs the ValidarAo* hook of that kind
    /// and throws a RegraDeNegocioException with every broken rule found.
    /// </summary>
    public abstract class EntidadeRN : EntidadeRNInconformidade
    {
        protected DataBaseEntities _db;
        protected TipoDeValidacao _tipoDeValidacao;
        protected Auditoria.Acao auditoriaAcao;

        protected virtual void ValidarAoIncluir() { }

        protected virtual void ValidarAoAtualizar() { }

        protected virtual void ValidarAoCancelar() { }

        protected virtual void ValidarAoExcluir() { }

        /// <summary>
        /// Sets auditoriaAcao from the kind of validation, runs its hook and reports the broken
        /// rules.
        /// </summary>
        protected void Validar()
        {
            _inconformidades.Clear();

            switch (_tipoDeValidacao)
            {
                case TipoDeValidacao.AoIncluir:
                    auditoriaAcao = Auditoria.Acao.Incluiu;
                    ValidarAoIncluir();
                    break;
                case TipoDeValidacao.AoAtualizar:
                    auditoriaAcao = Auditoria.Acao.Alterou;
                    ValidarAoAtualizar();
                    break;
                case TipoDeValidacao.AoCancelar:
                    auditoriaAcao = Auditoria.Acao.Alterou;
                    ValidarAoCancelar();
                    break;
                case TipoDeValidacao.AoExcluir:
                    auditoriaAcao = Auditoria.Acao.Excluiu;
                    ValidarAoExcluir();
                    break;
            }

            VerificaInconformidades();
        }
    }
}
