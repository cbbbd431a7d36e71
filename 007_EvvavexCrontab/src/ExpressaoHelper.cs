/*
 * Turns a cron expression into a human-readable description with CronExpressionDescriptor,
 * returning an empty string whenever the library throws.
 */
using CronExpressionDescriptor;
using NCrontab;
using System;

namespace Evvavex.Crontab
{
    public static class ExpressaoHelper
    {
        public static string DescricaoExpressao(string expressaoCron)
        {
            try
            {
                return ExpressionDescriptor.GetDescription(expressaoCron);
            }
            catch (Exception e)
            {
                return String.Empty;
            }
        }
    }
}
