using System;

namespace Evvavex.Util
{
    /// <summary>
    /// Marks a view-model property as shown but not edited on screen.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ReadOnlyAttribute : Attribute
    {
    }
}
