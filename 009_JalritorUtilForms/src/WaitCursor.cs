using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Jalritor.Util.Forms
{
    /// <summary>
    /// Shows a cursor (the hourglass) on every open form while a slow job runs; disposing puts
    /// back each form's own cursor.
    /// </summary>
    public class WaitCursor : IDisposable
    {
        private readonly Dictionary<Form, Cursor> _cursoresAnteriores = new Dictionary<Form, Cursor>();

        public void SetCursorAllForms(Cursor cursor)
        {
            foreach (Form form in Application.OpenForms)
            {
                if (!_cursoresAnteriores.ContainsKey(form))
                    _cursoresAnteriores.Add(form, form.Cursor);
                form.Cursor = cursor;
            }
            Application.DoEvents();
        }

        public void Dispose()
        {
            foreach (var anterior in _cursoresAnteriores)
            {
                if (!anterior.Key.IsDisposed)
                    anterior.Key.Cursor = anterior.Value;
            }
            _cursoresAnteriores.Clear();
        }
    }
}
