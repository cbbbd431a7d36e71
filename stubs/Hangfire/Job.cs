// Plain stand-in for Hangfire.Core (does not restore on net48 here): a job as the class, method
// and arguments of a call. The arguments are evaluated and kept as JSON when the job is made, so
// later changes to the objects passed do not reach the job.
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using Newtonsoft.Json;

namespace Hangfire
{
    internal class Job
    {
        public Type Type { get; private set; }
        public MethodInfo Method { get; private set; }
        private string[] _argumentos;

        /// <summary>
        /// The arguments as stored (one JSON text each).
        /// </summary>
        public string[] Argumentos => _argumentos;

        /// <summary>
        /// The job as read back from the storage: the class by its assembly-qualified name and the
        /// method by its name and parameter types.
        /// </summary>
        public static Job FromStorage(string tipo, string metodo, string[] tiposParametros, string[] argumentos)
        {
            var type = Type.GetType(tipo, true);
            var parametros = tiposParametros.Select(p => Type.GetType(p, true)).ToArray();
            var method = type.GetMethod(metodo, BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static, null, parametros, null)
                ?? throw new MissingMethodException(tipo, metodo);
            return new Job { Type = type, Method = method, _argumentos = argumentos };
        }

        public static Job FromExpression(Expression<Action> methodCall)
        {
            var chamada = methodCall.Body as MethodCallExpression;
            if (chamada == null)
                throw new ArgumentException("Expression body should be of type `MethodCallExpression`", nameof(methodCall));

            return new Job
            {
                Type = chamada.Object?.Type ?? chamada.Method.DeclaringType,
                Method = chamada.Method,
                _argumentos = chamada.Arguments
                    .Select(a => JsonConvert.SerializeObject(Expression.Lambda(Expression.Convert(a, typeof(object))).Compile().DynamicInvoke()))
                    .ToArray()
            };
        }

        /// <summary>
        /// Calls the method on a new instance of its class (none for a static method).
        /// </summary>
        public void Perform()
        {
            var parametros = Method.GetParameters();
            var argumentos = new object[parametros.Length];
            for (int i = 0; i < parametros.Length; i++)
                argumentos[i] = JsonConvert.DeserializeObject(_argumentos[i], parametros[i].ParameterType);

            object instancia = Method.IsStatic ? null : Activator.CreateInstance(Type);
            try
            {
                Method.Invoke(instancia, argumentos);
            }
            catch (TargetInvocationException ex) when (ex.InnerException != null)
            {
                throw ex.InnerException;
            }
            finally
            {
                (instancia as IDisposable)?.Dispose();
            }
        }
    }
}
