/*
 * Finds the property a lambda selects, such as x => x.Nome, and returns its type or its name. The
 * lambda body is unwrapped through any UnaryExpression until a MemberExpression remains. If the
 * member is not a property, or the body has another shape, the callers get null or an empty string
 * instead of an exception.
 */
using System;
using System.Linq.Expressions;
using System.Reflection;

namespace Evvavex.Util
{
    public static class ReflectionHelper
    {
        public static Type RecuperarTipoDaPropriedade<T>(Expression<Func<T, object>> expression)
        {
            var propriedade = RecuperaPropriedadeDaExpressao(expression.Body);
            if (propriedade == null)
                return null;
            return propriedade.PropertyType;
        }

        public static string RecuperaNomeDaPropriedade<T>(Expression<Func<T, object>> expression)
        {
            var propriedade = RecuperaPropriedadeDaExpressao(expression.Body);
            if (propriedade == null)
                return string.Empty;
            return propriedade.Name;
        }

        public static PropertyInfo RecuperaPropriedadeDaExpressao(Expression expression)
        {
            MemberInfo memberInfo = null;
            // A value-type property returned as object arrives wrapped in a Convert node, for
            // example Convert(x.Count), so the operand is unwrapped to reach the member.
            if (expression is UnaryExpression)
            {
                memberInfo = ConverteMemberExpression(((UnaryExpression)expression).Operand);
            }
            if (expression is MemberExpression)
                memberInfo = ConverteMemberExpression(expression);

            // A field or any other member kind is rejected here, so only properties produce a
            // result.
            if (memberInfo is PropertyInfo)
                return memberInfo as PropertyInfo;

            return null;
        }

        private static MemberInfo ConverteMemberExpression(Expression expression)
        {
            var memberExpression = ConverteExpressao(expression);
            if (memberExpression is MemberExpression)
                return ((MemberExpression)memberExpression).Member;
            return null;
        }

        private static Expression ConverteExpressao(Expression expression)
        {
            // Recurses through nested unary nodes, so Convert(Convert(x.P)) still reaches x.P.
            if (expression is UnaryExpression)
                return ConverteExpressao(((UnaryExpression)expression).Operand);
            else
                return expression;
        }

    }
}
