/*
 * Validates an order-value band used for freight pricing when it is included or updated: the start
 * must not exceed the end, and the band must not overlap any other stored band. Validar(tipo, db)
 * stores the validation kind and the context in inherited fields, then runs the inherited
 * Validar(). The include and update hooks both run the checks, while the cancel and delete hooks
 * add nothing. Each problem is added to _inconformidades rather than thrown.
 */
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using linq = System.Linq.Expressions;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_PedidosConfiguradorFrete : EntidadeRN, IEntidade
    {
        public void Validar(Util.TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;

            Validar();
        }

        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void ValidarCampos()
        {
        }

        private void ValidarRegistroDuplicado()
        {
            // This only records the inverted range. The overlap queries below still run with the
            // inverted values.
            if (IntervaloInicialValorPedido > IntervaloFinalValorPedido)
                _inconformidades.Add(new RegraInvalida("Intervalo Superior deve ser maior que o Intervalo Inferior.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorFrete>(x => x.IntervaloFinalValorPedido)));

            var inconformidade = true;

            List<TAB_PedidosConfiguradorFrete> registros;

            // Finds other bands that contain this start, with inclusive bounds. Cod != this.Cod
            // keeps the row from matching itself on update. Example: a stored [100,200] against a
            // new [150,300] matches, because 100 <= 150 and 200 >= 150. A new [200,300] also
            // matches, since a shared edge counts.
            registros = _db.TAB_PedidosConfiguradorFrete
                .Where(x => x.Cod != this.Cod
                        && x.IntervaloInicialValorPedido <= this.IntervaloInicialValorPedido 
                        && x.IntervaloFinalValorPedido >= this.IntervaloInicialValorPedido).ToList();

            if (registros.Count > 0)
            {
                _inconformidades.Add(new RegraInvalida("Intervalo Inferior dentro do intervalo de valores de outro registro.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorFrete>(x => x.IntervaloInicialValorPedido)));
                inconformidade = false;
            }

            // The same test is applied to this end. A stored [100,200] against a new [50,150]
            // matches here, because 100 <= 150 <= 200.
            registros = _db.TAB_PedidosConfiguradorFrete.Where(x => x.Cod != this.Cod
                && x.IntervaloInicialValorPedido <= this.IntervaloFinalValorPedido
                && x.IntervaloFinalValorPedido >= this.IntervaloFinalValorPedido).ToList();

            if (registros.Count > 0)
            {
                _inconformidades.Add(new RegraInvalida("Intervalo Superior dentro do intervalo de valores de outro registro.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorFrete>(x => x.IntervaloFinalValorPedido)));
                inconformidade = false;
            }

            // This is reached only when neither end fell inside another band. It catches a stored
            // band lying wholly inside this one, such as a stored [100,200] against a new
            // [50,300], whose start of 100 lies between 50 and 300.
            if (inconformidade == true)
            {
                registros = _db.TAB_PedidosConfiguradorFrete
                    .Where(x => x.Cod != this.Cod 
                        && ((x.IntervaloInicialValorPedido >= this.IntervaloInicialValorPedido && x.IntervaloInicialValorPedido <= this.IntervaloFinalValorPedido) 
                        || (x.IntervaloFinalValorPedido >= this.IntervaloInicialValorPedido && x.IntervaloFinalValorPedido <= this.IntervaloFinalValorPedido))).ToList();

                if (registros.Count > 0)
                {
                    _inconformidades.Add(new RegraInvalida("Intervalo informado dentro do intervalo de valores de outro registro.", Evvavex.Util.ReflectionHelper.RecuperaNomeDaPropriedade<TAB_PedidosConfiguradorFrete>(x => x.IntervaloFinalValorPedido)));
                }
            }
        }

        public TAB_PedidosConfiguradorFrete()
        {
        }

        public int Cod { get; set; }
        public decimal IntervaloInicialValorPedido { get; set; }
        public decimal IntervaloFinalValorPedido { get; set; }
        public decimal ValorFrete { get; set; }
    }
}
