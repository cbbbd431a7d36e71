/*
 * Registers three dbo scalar functions in the Entity Framework store model so that LINQ queries
 * can call them. EF calls Apply while it builds the store model, and Apply hands each function's
 * name, return kind and parameter kinds to Adicionar. Adicionar builds a composable, non-built-in
 * EdmFunction from them, taking positional parameters from CriarParametros and mapping every kind
 * to a provider store type through TipoDoBanco.
 */
using System.Data.Entity.Core.Metadata.Edm;
using System.Data.Entity.Infrastructure;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Declares the dbo scalar functions of DataBaseEntities.Funcoes in the store model, so that
    /// their [DbFunction] methods translate to SQL calls.
    /// </summary>
    internal class FuncoesBanco : IStoreModelConvention<EntityContainer>
    {
        /// <summary>
        /// The store namespace that EF code first uses; a [DbFunction] attribute must name this
        /// same namespace for its method to bind to these functions.
        /// </summary>
        public const string Namespace = "CodeFirstDatabaseSchema";

        public void Apply(EntityContainer item, DbModel model)
        {
            // The kinds after the return kind are the parameters in SQL order: this one returns a
            // string from two Int32 arguments.
            Adicionar(model, "FUN_EmailCliente", PrimitiveTypeKind.String, PrimitiveTypeKind.Int32, PrimitiveTypeKind.Int32);
            Adicionar(model, "FUN_TelefoneCliente", PrimitiveTypeKind.String, PrimitiveTypeKind.Int32, PrimitiveTypeKind.Int32);
            Adicionar(model, "FUN_CustoCotacaoLiquidoComponentes", PrimitiveTypeKind.Decimal, PrimitiveTypeKind.Int32);
        }

        private static void Adicionar(DbModel model, string nome, PrimitiveTypeKind retorno, params PrimitiveTypeKind[] parametros)
        {
            // IsComposable lets the call sit inside a larger query, and IsNiladic false makes the
            // generated SQL pass arguments in parentheses.
            var funcao = EdmFunction.Create(nome, Namespace, DataSpace.SSpace, new EdmFunctionPayload
            {
                Schema = "dbo",
                IsComposable = true,
                IsBuiltIn = false,
                IsNiladic = false,
                IsAggregate = false,
                ParameterTypeSemantics = ParameterTypeSemantics.AllowImplicitConversion,
                Parameters = CriarParametros(model, parametros),
                ReturnParameters = new[] { FunctionParameter.Create("ReturnValue", TipoDoBanco(model, retorno), ParameterMode.ReturnValue) }
            }, null);

            model.StoreModel.AddItem(funcao);
        }

        private static FunctionParameter[] CriarParametros(DbModel model, PrimitiveTypeKind[] tipos)
        {
            var parametros = new FunctionParameter[tipos.Length];
            // Parameters are named by position: two Int32 kinds give p0 and p1.
            for (int i = 0; i < tipos.Length; i++)
                parametros[i] = FunctionParameter.Create("p" + i, TipoDoBanco(model, tipos[i]), ParameterMode.In);
            return parametros;
        }

        private static EdmType TipoDoBanco(DbModel model, PrimitiveTypeKind tipo)
        {
            // Turns the EDM primitive kind into the provider's store type with default facets, for
            // example Int32 into int on SQL Server.
            return model.ProviderManifest.GetStoreType(TypeUsage.CreateDefaultTypeUsage(PrimitiveType.GetEdmPrimitiveType(tipo))).EdmType;
        }
    }
}
