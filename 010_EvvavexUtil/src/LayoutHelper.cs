/*
 * Picks black or white text for a background: weighted RGB luminance scaled to 0–1 above 0.5 gives
 * black, otherwise white.
 */
using System.Drawing;
using System;

namespace Evvavex.Util
{

    public class LayoutHelper
    {
        public static Color GetTextColorBasedOnContrast(Color backgroundColor)
        {
            double luminance = (0.299 * backgroundColor.R + 0.587 * backgroundColor.G + 0.114 * backgroundColor.B) / 255;

            return luminance > 0.5 ? Color.Black : Color.White; // Escolha mais clara ou escura
        }
    }

}
