/*
 * COM entry point that shows the connection manager as a modeless window owned by the host's
 * window and returns its handle; SetKernelEvents then gives the host object to that same form.
 */
using System;
using System.Runtime.InteropServices;
using System.Resources;
using System.Windows.Forms;

namespace DotNetDialogs
{
	[Guid("4BD58E99-2912-4e4a-8C75-701EAB3C4C27")]
	[ComVisible(true)]
	public class DotNetDialogsStart: IDotNetDialogsStart
	{
		/// <summary>
		/// SetKernelEvents writes to this field, so it must be called after
		/// RunConnectionManagerDialog.
		/// </summary>
		static ConnectionManagerDlg form;
		public void RunConnectionManagerDialog(long parentHWND, out IntPtr nHWND)
		{
			form = new ConnectionManagerDlg();
			NativeWindow nativeWindow = new NativeWindow();
			try
			{
			nativeWindow.AssignHandle(new IntPtr(parentHWND));
			}
			 catch(Exception )
			{}
			
			form.Show(nativeWindow);
			nHWND = form.Handle;
		}
		// get the kernel object
		public void SetKernelEvents(AstSTEELAUTOMATIONLib.AstDotNetExchangeUtilities kernelEvents)
		{
			form.KernelEvents = kernelEvents;
		}
	}
}
