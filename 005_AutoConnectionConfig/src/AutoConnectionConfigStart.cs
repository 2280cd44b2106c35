using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using AstSTEELAUTOMATIONLib;

namespace AutoConnectionConfig
{
    /// <summary>
    /// The class the host creates through COM: it sets the kernel object and the drawing, then runs
    /// the configuration window owned by its own window.
    /// </summary>
    [ComVisible(true)]
    [Guid("8CB90545-749C-440C-8527-5E88381766C5")]
    public class AutoConnectionConfigStart : IAutoConnectionConfigStart
    {
        private AstDotNetExchangeUtilities m_KernelEvent;
        private string m_strDwgFullPathName;

        public AstDotNetExchangeUtilities KernelEvent
        {
            set { m_KernelEvent = value; }
            get { return m_KernelEvent; }
        }

        public string DwgFullPathName
        {
            set { m_strDwgFullPathName = value; }
            get { return m_strDwgFullPathName; }
        }

        public void RunDialog(long parentHWND)
        {
            MainForm form = new MainForm();
            form.KernelEvents = m_KernelEvent;
            form.DwgFullPathName = m_strDwgFullPathName;
            NativeWindow nativeWindow = new NativeWindow();
            try
            {
                // The host window is wrapped so the window is owned by it; if this fails, the window
                // is shown without an owner.
                nativeWindow.AssignHandle(new IntPtr(parentHWND));
            }
            catch (Exception)
            { }

            form.ShowDialog(nativeWindow);
            nativeWindow.ReleaseHandle();
        }
    }
}
