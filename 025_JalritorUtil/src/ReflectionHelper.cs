using System;
using System.Linq.Expressions;
using System.Reflection;

namespace Jalritor.Util
{
    public static class ReflectionHelper
    {
        /// <summary>
        /// Com base em uma expressão, este método retorna o tipo da propriedade CLR
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="expression"></param>
        /// <returns></returns>
        public static Type RecuperarTipoDaPropriedade<T>(Expression<Func<T, object>> expression)
        {
            // Only the body is inspected, so a lambda whose body is not a property access yields
            // null.
            var propertyInfo = RecuperaPropriedadeDaExpressao(expression.Body);

            if (propertyInfo == null)
                return null;

            // This is the property's declared type, also when the body is the object conversion
            // that boxes a value-type property.
            return propertyInfo.PropertyType;
        }


        /// <summary>
        /// Com base em uma expressão, este método retorna o nome da propriedade CLR
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="expression"></param>
        /// <returns></returns>
        public static string RecuperaNomeDaPropriedade<T>(Expression<Func<T, object>> expression)
        {
            // For example, x => x.Nome gives "Nome", and x => x.Idade, boxed to object, also gives
            // "Idade".
            var propertyInfo = RecuperaPropriedadeDaExpressao(expression.Body);

            if (propertyInfo == null)
                return String.Empty;

            return propertyInfo.Name;
        }


        /// <summary>
        /// Recupera uma propriedade valida de uma expressão
        /// Retornando null, caso não exista uma propriedade valida
        /// </summary>
        /// <param name="expression"></param>
        /// <returns></returns>
        public static PropertyInfo RecuperaPropriedadeDaExpressao(Expression expression)
        {
            // A body wrapped in conversions, such as the boxing cast added for value-type
            // properties under Func<T, object>, is unwrapped. Fields and method calls give null.
            MemberInfo memberInfo = null;

            if (expression is UnaryExpression)
                memberInfo = ConverteMemberExpression(((UnaryExpression)expression).Operand);

            if (expression is MemberExpression)
                memberInfo = ConverteMemberExpression(expression);

            if (memberInfo is PropertyInfo)
                return memberInfo as PropertyInfo;

            else
                return null;
        }

        #region métodos privados

        private static MemberInfo ConverteMemberExpression(Expression expression)
        {
            Expression convertedExpression = ConverteExpressao(expression);

            if (convertedExpression is MemberExpression)
                return ((MemberExpression)convertedExpression).Member;

            else
                return null;
        }


        /// <summary>
        /// Recursion removes nested unary nodes, for example a double cast, until it reaches a node
        /// that is not unary.
        /// </summary>
        private static Expression ConverteExpressao(Expression expression)
        {
            if (expression is UnaryExpression)
                return ConverteExpressao(((UnaryExpression)expression).Operand);

            else
                return expression;
        }

        #endregion
    }
}
