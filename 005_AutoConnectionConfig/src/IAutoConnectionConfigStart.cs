/*
 * Declares a COM-visible contract through which a caller sets an exchange object and a drawing
 * path, then opens a dialog.
 */
using System;
using System.Runtime.InteropServices;

using AstSTEELAUTOMATIONLib;



namespace AutoConnectionConfig
{
    [ComVisible(true)]	// visible to COM clients
    [Guid("51DD4D8F-090C-4c7c-A212-85F5E4D75971")]
    public interface IAutoConnectionConfigStart
    {
        AstDotNetExchangeUtilities KernelEvent
        {
            set;
            get;
        }

        string DwgFullPathName
        {
            set;
            get;
        }
        void RunDialog(long parentHWND);
    }
}
