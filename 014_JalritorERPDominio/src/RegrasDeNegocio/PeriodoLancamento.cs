namespace Jalritor.ERP.Dominio.RegrasDeNegocio
{
    using System;
    using System.Linq;
    using Jalritor.ERP.Dominio.Repositorio;
    using Jalritor.Util.AppPortal;
    using Jalritor.Util.UI.Mensagens.Exception;

    /// <summary>
    /// The closed posting periods (TAB_PeriodoLancamentosDatas): each row closes every date up to
    /// its Data, for ordinary users (Usuarios) and/or administrators (Administradores), for one
    /// company or, without a company, for all of them.
    /// </summary>
    public class PeriodoLancamento
    {
        private readonly DataBaseEntities _db;

        public PeriodoLancamento(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Throws when the date falls in a period closed for the signed-in user's kind and company.
        /// </summary>
        public void Verificar(DateTime data)
        {
            var sessao = _db.SessionUser;
            int codEmpresas = sessao?.CodEmpresa ?? 0;
            bool administrador = sessao != null && sessao.TipoDeUsuario == ValidarUsuarioSuporte.TipoDeUsuario.Administrator;

            var datas = _db.TAB_PeriodoLancamentosDatas.Where(p => p.CodEmpresas == null || p.CodEmpresas == codEmpresas);
            datas = administrador ? datas.Where(p => p.Administradores) : datas.Where(p => p.Usuarios);

            DateTime? fechadoAte = datas.Select(p => (DateTime?)p.Data).Max();
            if (fechadoAte.HasValue && data.Date <= fechadoAte.Value.Date)
                throw new RegraDeNegocioException(String.Format("Período de lançamento fechado até {0:dd/MM/yyyy}. Não é possível lançar na data {1:dd/MM/yyyy}.", fechadoAte.Value, data));
        }
    }
}
