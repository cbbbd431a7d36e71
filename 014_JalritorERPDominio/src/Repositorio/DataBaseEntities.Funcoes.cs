using System;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// The database's scalar functions, callable inside LINQ to Entities queries (they run in
    /// SQL; calling them outside a query throws). Their store side is declared by FuncoesBanco.
    /// </summary>
    public partial class DataBaseEntities
    {
        /// <summary>
        /// dbo.FUN_EmailCliente: the client's e-mail of the given kind.
        /// </summary>
        [DbFunction(FuncoesBanco.Namespace, "FUN_EmailCliente")]
        public string FUN_EmailCliente(int codClientes, int tipo)
        {
            throw new NotSupportedException("FUN_EmailCliente runs only inside a query.");
        }

        /// <summary>
        /// dbo.FUN_TelefoneCliente: the client's phone of the given kind.
        /// </summary>
        [DbFunction(FuncoesBanco.Namespace, "FUN_TelefoneCliente")]
        public string FUN_TelefoneCliente(int codClientes, int tipo)
        {
            throw new NotSupportedException("FUN_TelefoneCliente runs only inside a query.");
        }

        /// <summary>
        /// dbo.FUN_CustoCotacaoLiquidoComponentes: the component's net quoted cost (null when it
        /// has none).
        /// </summary>
        [DbFunction(FuncoesBanco.Namespace, "FUN_CustoCotacaoLiquidoComponentes")]
        public decimal? FUN_CustoCotacaoLiquidoComponentes(int codComponentes)
        {
            throw new NotSupportedException("FUN_CustoCotacaoLiquidoComponentes runs only inside a query.");
        }
    }
}
