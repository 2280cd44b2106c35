// Stand-in for the host's automation type library (AstSTEELAUTOMATIONLib): the enum eUIErrorCodes as the rules
// and design modules use it. Every member name the callers spell is here; names that mean the same
// share a value.
namespace AstSTEELAUTOMATIONLib
{
    /// <summary>Result of a selection prompt (also the COM error code a failed selection raises): 0 OK; the user aborted the input, gave a wrong input, or ended a selection with nothing chosen.</summary>
    public enum eUIErrorCodes
    {
        kUIOk = 0,
        InputAbort = 909993,
        InputError = 909994,
        SelectionCancel = 909995,
    }
}
