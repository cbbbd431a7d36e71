/*
 * Checks whether NCrontab accepts a cron expression; six space-separated fields are parsed as
 * including a seconds field.
 */
using NCrontab;
using System;
using System.Linq;

namespace Evvavex.Crontab
{
    public static class ValidacoesHelper
    {
    
        public static bool ValidaExpressaoCron(string expressaoCron)
        {
            try
            {
                var opt = new CrontabSchedule.ParseOptions();
                var count = expressaoCron.Split(' ').Count();
                if (count == 6)
                    opt.IncludingSeconds = true;
                CrontabSchedule.Parse(expressaoCron, opt);
                return true;
            }
            catch(Exception e)
            {
                // Any exception, including a null argument failing at Split, yields false.
                return false;
            }
        }
    }
}
