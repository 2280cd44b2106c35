using System;
using System.Runtime.InteropServices;
using AstSTEELAUTOMATIONLib;


namespace DotNetDialogs 
{
/// <summary>
/// Interface for running different .Net dialogs
/// </summary>
[ComVisible(true)]
[Guid("E7F6E046-7246-427c-8D04-98453FE8E4FB")]
public interface IDotNetDialogsStart
{
	/// <summary>
	/// Runs the connection manager dialog
	/// </summary>
	/// <param name="parentHWND">Parent window (AST main dialog)</param>
	/// <param name="nHWND">Handler of the out message</param>
	void RunConnectionManagerDialog(Int64 parentHWND, out System.IntPtr nHWND);

	/// <summary>
	/// Some events from the Connection Manager object
	/// </summary>
	/// <param name="kernelEvents">Connection Manager object</param>
	 void SetKernelEvents(AstDotNetExchangeUtilities kernelEvents);
}
}
