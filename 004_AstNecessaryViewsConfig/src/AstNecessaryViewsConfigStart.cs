/*
 * Shows the necessary-views dialog modally, owned by the host window whose handle the COM caller
 * passes in.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace AstNecessaryViewsConfig
{
    /// <summary>
    /// The class the host creates through COM to configure the necessary views.
    /// </summary>
    [Guid("1E295951-65F2-4332-A503-38702D9BD71C")]
    [ComVisible(true)]
    public class AstNecessaryViewsConfigStart : IAstNecessaryViewsConfigStart
    {
        public void RunDialog(Int64 parentHWND)
        {
            NecessaryViewsDlg form = new NecessaryViewsDlg();
            NativeWindow nativeWindow = new NativeWindow();
            try
            {
                // If wrapping the handle throws, the failure is ignored and the dialog still
                // opens.
                nativeWindow.AssignHandle(new IntPtr(parentHWND));
            }
            catch (Exception)
            { }

            form.ShowDialog(nativeWindow);
            // Runs once the modal dialog closes, detaching the wrapper so the host window is no
            // longer subclassed.
            nativeWindow.ReleaseHandle();
        }
    }
}
