// Members of frota_TAB_Rotas_PontosClientes that the route stop customer rules
// (RegrasDeNegocio/Frota/Rotas/Pontos/Clientes) read and write; the map leaves the column to EF's
// conventions.
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Evvavex.Util;
using System.Linq;

namespace Jalritor.ERP.Dominio.Repositorio.ModelFrota
{
    public partial class frota_TAB_Rotas_PontosClientes : EntidadeRN
    {
        /// <summary>
        /// Position of the customer within its stop; as a plain int it is 0 when never set, and no
        /// rule in this class checks it.
        /// </summary>
        public int Ordem { get; set; }

        /// <summary>
        /// Sets the validation type and the context, then runs the base Validar(); both fields must
        /// be set before that call because ValidarAoIncluir queries _db.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            // Keys of 0 or below count as not informed; each failure is added to _inconformidades
            // instead of stopping, so the caller gets every problem at once.
            if (CodRotasPontos <= 0) _inconformidades.Add(new RegraInvalida("Ponto da rota não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_PontosClientes>(x => x.CodRotasPontos)));
            if (CodClientes <= 0) _inconformidades.Add(new RegraInvalida("Cliente não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_PontosClientes>(x => x.CodClientes)));

            // Any other row (Cod differs, so an edited row does not match itself) with the same
            // stop and customer makes this a duplicate; AsNoTracking reads the stored rows without
            // attaching them.
            if (_db.frota_TAB_Rotas_PontosClientes.AsNoTracking().Any(x => x.Cod != Cod && x.CodRotasPontos == CodRotasPontos && x.CodClientes == CodClientes))
                _inconformidades.Add(new RegraInvalida("Cliente já vinculado a este ponto da rota.", ReflectionHelper.RecuperaNomeDaPropriedade<frota_TAB_Rotas_PontosClientes>(x => x.CodClientes)));
        }
    }
}
