/*
 * Turns an array of stack frames into readable text, one line per frame showing the declaring
 * type, the method, the file and the line.
 */
using System.Diagnostics;
using System.Text;

namespace Jalritor.Util
{
    public static class StackTrace
    {
        public static string RetornaTextoStackTrace(StackFrame[] frames)
        {
            StringBuilder sb = new StringBuilder();

            sb.AppendLine("Stack Trace:");

            foreach (StackFrame frame in frames)
            {
                sb.Append(string.Format("{0}.{1}",
                       frame.GetMethod().DeclaringType,
                       frame.GetMethod().Name));

                sb.Append(" " + frame.GetFileName() + " ");

                // A line number of zero means none is known, so the word linha is left out and
                // only the line break is written.
                sb.AppendLine(frame.GetFileLineNumber() > 0 ? "linha " + frame.GetFileLineNumber() : "");
            }

            return sb.ToString();
        }
    }
}
